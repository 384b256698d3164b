using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security.Principal;

namespace SetupHelper
{
    internal static class Helper
    {
        [DllImport("user32.dll")]
        private static extern bool EnumWindows(EnumWindowCallback callback, int lParam);

        [DllImport("user32.dll")]
        private static extern int GetWindowThreadProcessId(IntPtr hWnd, out int processId);

        [DllImport("user32.dll")]
        private static extern bool IsWindowVisible(IntPtr hWnd);

        /// <summary>
        /// Account names come from the well-known SIDs, so they are in the language of the OS,
        /// e.g. "Everyone" or "NT AUTHORITY\SYSTEM" on an English system.
        /// </summary>
        internal static string GetEveryoneAccountName()
        {
            return GetAccountName(WellKnownSidType.WorldSid);
        }

        internal static string GetSystemAccountName()
        {
            return GetAccountName(WellKnownSidType.LocalSystemSid);
        }

        internal static string GetNetworkServiceAccountName()
        {
            return GetAccountName(WellKnownSidType.NetworkServiceSid);
        }

        private static string GetAccountName(WellKnownSidType sidType)
        {
            return new SecurityIdentifier(sidType, null).Translate(typeof(NTAccount)).Value;
        }

        /// <summary>
        /// Compares dotted versions part by part as numbers ("10.50.1600.1" is above "10.0.0.0");
        /// a missing part counts as 0. Returns -1, 0 or 1.
        /// </summary>
        internal static int VerCompare(string version1, string version2)
        {
            string[] parts1 = version1.Split('.');
            string[] parts2 = version2.Split('.');

            for (int i = 0; i < Math.Max(parts1.Length, parts2.Length); i++)
            {
                int v1 = 0;
                int v2 = 0;
                if (i < parts1.Length)
                {
                    int.TryParse(parts1[i], out v1);
                }
                if (i < parts2.Length)
                {
                    int.TryParse(parts2[i], out v2);
                }
                if (v1 != v2)
                {
                    return v1 < v2 ? -1 : 1;
                }
            }
            return 0;
        }

        /// <summary>
        /// Brings the first visible window of a running process named in exeNames (e.g.
        /// "SQLEXPR_x64_ENU.exe") to the front. Returns true once such a window was activated.
        /// </summary>
        internal static bool ActivateSecurityWarningDialog(List<string> exeNames)
        {
            IntPtr found = IntPtr.Zero;

            EnumWindows(delegate (int hwnd, int lParam)
            {
                int processId;
                GetWindowThreadProcessId(new IntPtr(hwnd), out processId);
                try
                {
                    string exeName = Process.GetProcessById(processId).ProcessName + ".exe";
                    if (exeNames.Exists(name => string.Compare(name, exeName, true) == 0) && IsWindowVisible(new IntPtr(hwnd)))
                    {
                        found = new IntPtr(hwnd);
                        return false;
                    }
                }
                catch (ArgumentException)
                {
                    // The process has ended since the window was listed.
                }
                return true;
            }, 0);

            return found != IntPtr.Zero && SQLExprHelper.SetForegroundWindow(found);
        }
    }
}
