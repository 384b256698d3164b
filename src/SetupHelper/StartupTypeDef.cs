namespace SetupHelper
{
    /// <summary>
    /// Start mode of a SQL Server service as setup accepts it (written by name).
    /// </summary>
    public enum StartupTypeDef
    {
        Automatic,
        Manual,
        Disabled
    }
}
