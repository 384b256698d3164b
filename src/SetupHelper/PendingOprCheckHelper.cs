using Microsoft.Win32;

namespace SetupHelper
{
    internal static class PendingOprCheckHelper
    {
        /// <summary>
        /// Returns 1 when file operations wait for the next restart (the PendingFileRenameOperations
        /// value that FileHelper.CopyFile appends to holds entries), otherwise 0.
        /// </summary>
        internal static int CheckPendingFileRenameOperations()
        {
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Control\Session Manager"))
            {
                string[] pendingOps = (key == null) ? null : key.GetValue("PendingFileRenameOperations") as string[];
                return (pendingOps != null && pendingOps.Length > 0) ? 1 : 0;
            }
        }
    }
}
