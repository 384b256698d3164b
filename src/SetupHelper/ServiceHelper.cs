using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.ServiceProcess;
using System.Windows.Forms;
using SetupHelper.Forms;

namespace SetupHelper
{
    /// <summary>
    /// Stops Windows services for the time of an installation step and starts them again later, in
    /// another run of the helper. The services a stop took down are remembered in Results.ini
    /// (Program.RunningINIFile), in the section the caller names (default "WinSvses"), key
    /// "Services", as a comma-separated list; a start of that name restarts exactly those.
    /// </summary>
    internal static class ServiceHelper
    {
        // With this mode only running services are stopped and remembered; with any other, every
        // named service is stopped if it is not already and remembered, so the start runs them all.
        private const string RunningDetection = "RunningDetection";
        private const string Key_Services = "Services";

        /// <summary>
        /// serviceName is one service name or several separated by commas (or semicolons). Errors are
        /// logged and the remaining services are still handled.
        /// </summary>
        internal static void StopWindowsServices(string serviceName, string operateWhenService, string configName, bool waitCustomPage)
        {
            string[] names = serviceName.Split(new char[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries);
            List<string> remembered = GetServices(configName);
            FrmProgressBar frm = waitCustomPage ? ShowWaitPage("Stopping services") : null;

            for (int i = 0; i < names.Length; i++)
            {
                string name = names[i].Trim();
                UpdateWaitPage(frm, i, names.Length, string.Format("Stopping {0}...", name));
                try
                {
                    ServiceController sc = new ServiceController(name);
                    ServiceControllerStatus status = sc.Status;
                    if (String.Compare(operateWhenService, RunningDetection, true) == 0 && status != ServiceControllerStatus.Running)
                    {
                        Log.LogEntry(string.Format("ServiceHelper: {0} is not running ({1}); it is left as it is.", name, status), EventLogEntryType.Information);
                        continue;
                    }
                    if (status != ServiceControllerStatus.Stopped)
                    {
                        sc.Stop();
                        sc.WaitForStatus(ServiceControllerStatus.Stopped);
                        Log.LogEntry(string.Format("ServiceHelper: {0} has been stopped.", name), EventLogEntryType.Information);
                    }
                    if (!remembered.Exists(s => String.Compare(s, name, true) == 0))
                    {
                        remembered.Add(name);
                    }
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }
            }
            INIHelper.WriteValue(Program.RunningINIFile, configName, Key_Services, string.Join(",", remembered.ToArray()));
            CloseWaitPage(frm);
        }

        /// <summary>
        /// Starts the services remembered under configName and forgets them; one that fails to
        /// start stays remembered.
        /// </summary>
        internal static void ResumeWindowsServices(string configName, bool waitCurrentCustomPage)
        {
            List<string> names = GetServices(configName);
            List<string> failed = new List<string>();
            FrmProgressBar frm = waitCurrentCustomPage ? ShowWaitPage("Starting services") : null;

            for (int i = 0; i < names.Count; i++)
            {
                UpdateWaitPage(frm, i, names.Count, string.Format("Starting {0}...", names[i]));
                try
                {
                    ServiceController sc = new ServiceController(names[i]);
                    if (sc.Status != ServiceControllerStatus.Running)
                    {
                        sc.Start();
                        sc.WaitForStatus(ServiceControllerStatus.Running);
                        Log.LogEntry(string.Format("ServiceHelper: {0} has been started.", names[i]), EventLogEntryType.Information);
                    }
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                    failed.Add(names[i]);
                }
            }
            INIHelper.WriteValue(Program.RunningINIFile, configName, Key_Services, string.Join(",", failed.ToArray()));
            CloseWaitPage(frm);
        }

        private static List<string> GetServices(string configName)
        {
            return new List<string>(INIHelper.ReadValue(Program.RunningINIFile, configName, Key_Services).Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries));
        }

        private static FrmProgressBar ShowWaitPage(string title)
        {
            FrmProgressBar frm = new FrmProgressBar(title, "Please wait while the setup changes the state of the services.");
            frm.Show();
            Application.DoEvents();
            return frm;
        }

        // The page's range is 0 to 100.
        private static void UpdateWaitPage(FrmProgressBar frm, int done, int count, string message)
        {
            if (frm != null)
            {
                frm.UpdateProgress(done * 100 / Math.Max(count, 1), message);
                Application.DoEvents();
            }
        }

        private static void CloseWaitPage(FrmProgressBar frm)
        {
            if (frm != null)
            {
                frm.UpdateProgress(100, "");
                Application.DoEvents();
                frm.CloseForm();
            }
        }
    }
}
