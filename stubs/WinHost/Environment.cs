// Stand-in for the Windows folder that System.Environment.GetFolderPath(SpecialFolder.System) gives
// (Mono gives "" there): the stand-in host's <folder>/Windows/system32 (see HostFiles.cs), so "the root of
// the system drive" is "/". The other members SetupHelper calls pass through to System.Environment.
namespace SetupHelper
{
    internal static class Environment
    {
        internal enum SpecialFolder
        {
            System = global::System.Environment.SpecialFolder.System
        }

        public static string MachineName
        {
            get { return global::System.Environment.MachineName; }
        }

        public static string GetFolderPath(SpecialFolder folder)
        {
            string path = global::System.IO.Path.Combine(HostFiles.Dir, "Windows", "system32");
            global::System.IO.Directory.CreateDirectory(path);
            return path;
        }
    }
}
