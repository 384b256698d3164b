/*
 * Serves as the command-line entry point, dispatching on the first two arguments: "ShowDialog"
 * plus a page name opens one wizard form, and "ExecCommand" plus a task name runs one setup task
 * through a helper class. Both names are matched case-insensitively against the names of
 * WizardPageId and CommandId members, so renaming a member changes the accepted argument. Later
 * arguments are passed on by position. A helper's integer result becomes the process exit code,
 * while dialogs, unmatched names and calls with fewer than two arguments leave it at 0.
 */
using System;
using System.IO;
using System.Diagnostics;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;

namespace SetupHelper
{
    internal static class Program
    {
        //Command to show dialog.
        private const string CMD_ShowDialog = "ShowDialog";

        //Command to execute command.
        private const string CMD_ExecCommand = "ExecCommand";

        /// <summary>
        /// Joins the folder of the executing assembly with Results.ini, e.g. an assembly at
        /// C:\App\SetupHelper.exe gives C:\App\Results.ini.
        /// </summary>
        public static string RunningINIFile
        {
            get
            {
                return String.Format("{0}\\{1}", Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Results.ini");
            }
        }

        /// <summary>
        /// Each member's name is the task text accepted after ExecCommand; Main compares against
        /// ToString(), so only the names matter, not the numeric values.
        /// </summary>
        public enum CommandId
        {
            CreateWizINIFile,
            EnableWebApps,
            StartStopWinServices,
            CreateWebsite,
            DeleteWebsite,
            CreateVDirectory,
            DeleteVDirectory,
            InstallVirAppScriptMaps,
            InstSQLEngine,
            InstSQLSSMS,
            CheckPendingFileOpr,
            ConvertPortalLocFile,
            CopyFile,
            KillProcess,
            SetMimeType,
            InitReportService,
            InstallReportingService,
            UninstallReportingService,
            GetLocalizedAccountNames
        }

        /// <summary>
        /// Member names are the page text accepted after ShowDialog; MaxConfigureVirtualApps is
        /// also passed to INIHelper.GetIniFile when EnableWebApps looks for that page's INI file.
        /// </summary>
        public enum WizardPageId
        {
            MaxSelectWebsite,
            MaxConfigureVirtualApps,
            MaxSelectDbOption,
            MaxSSRSSettings,
            MaxSetLicenseServer
        }

        /// <summary>
        /// Windows Forms needs a single-threaded apartment on the thread that runs the form, so
        /// this attribute must stay on Main.
        /// </summary>
        [STAThread]
        private static int Main(string[] args)
        {
            // Exit code, left at 0 unless a task branch assigns a helper result or an
            // argument-count error.
            int result = 0;

            // Runs on every start, before any argument is checked.
            Log.CreateEventSource();

            // Both calls must come before any form is created, because
            // SetCompatibleTextRenderingDefault throws once a window exists.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // With zero or one argument nothing runs and the exit code is 0, e.g. a bare
            // "ShowDialog".
            if (args.Length > 1)
            {
                //Command to show different dialogs.
                if (String.Compare(args[0], CMD_ShowDialog, true) == 0)
                {
                    //Read additional arguments.
                    List<String> arguments = new List<string>();

                    // Arguments from index 2 onward belong to the page, e.g. ShowDialog
                    // MaxSelectWebsite a b yields [a, b]; with exactly two arguments the list is
                    // empty.
                    for (int i=2; i < args.Length; i++)
                    {
                        arguments.Add(args[i]);
                    }


                    Forms.SetupWizardBase form = null;
                    // args[1] is present here because of the outer Length > 1 check.
                    String page = args[1];

                    // Matching ignores case, so maxselectwebsite also opens FrmWebsiteInfo; a name
                    // matching none of the five pages leaves form null.
                    if (String.Compare(page, WizardPageId.MaxSelectWebsite.ToString(), true) == 0)
                    {
                        form = new Forms.FrmWebsiteInfo();
                    }
                    else if (String.Compare(page, WizardPageId.MaxConfigureVirtualApps.ToString(), true) == 0)
                    {
                        form = new Forms.FrmVirtualAppInfo();
                    }
                    else if (String.Compare(page, WizardPageId.MaxSelectDbOption.ToString(), true) == 0)
                    {
                        form = new Forms.FrmDbServerOption();
                    }
                    else if (String.Compare(page, WizardPageId.MaxSetLicenseServer.ToString(), true) == 0)
                    {
                        form = new Forms.FrmLicenseServer();
                    }
                    else if (String.Compare(page, WizardPageId.MaxSSRSSettings.ToString(), true) == 0)
                    {
                        form = new Forms.FrmSSRSSettings();
                    }

                    if (form != null)
                    {
                        //Preload arguments first.
                        form.ReadArguments(arguments);

                        // Blocks until the form closes; nothing from the dialog is copied to
                        // result, so ShowDialog always exits with 0.
                        Application.Run(form);
                    }
                }
                //Command to execute command.
                else if (String.Compare(args[0], CMD_ExecCommand, true) == 0)
                {
                    String taskName = args[1];

                    // Needs two paths at args[2] and args[3]; with fewer than four arguments the
                    // exit code is -1 rather than the -9999 most other tasks use.
                    if (String.Compare(taskName, CommandId.ConvertPortalLocFile.ToString(), true) == 0)
                    {
                        if (args.Length >= 4)
                        {
                            result = PortalLocFileHelper.Convert(args[2], args[3]);
                        }
                        else
                        {
                            result = -1;
                        }
                    }
                    else if (String.Compare(taskName, CommandId.EnableWebApps.ToString(), true) == 0)
                    {
                        // Without a folder argument nothing runs and the exit code stays 0;
                        // EnableWebApps returns nothing into result either way.
                        if (args.Length > 2)
                        {
                            String moduleFolder = args[2];

                            //Remove last character if it is a double quote mark
                            if (moduleFolder.EndsWith("\""))
                            {
                                // Only one trailing quote is removed, e.g. C:\Mods\" becomes
                                // C:\Mods\, the form Windows argument parsing produces for a
                                // quoted path ending in a backslash.
                                moduleFolder = moduleFolder.Substring(0, moduleFolder.Length - 1);
                            }

                            // The task does nothing, still exiting with 0, when the virtual-apps
                            // INI file does not exist.
                            String iniFile = INIHelper.GetIniFile(WizardPageId.MaxConfigureVirtualApps);

                            if (File.Exists(iniFile))
                            {
                                MaxWebAppHelper.EnableWebApps(moduleFolder, iniFile);
                            }
                        }
                    }
                    else if (String.Compare(taskName, CommandId.StartStopWinServices.ToString(), true) == 0)
                    {
                        // Needs an action and at least one more value; an action other than stop
                        // or start does nothing.
                        if (args.Length > 3)
                        {
                            if (String.Compare(args[2], "stop", true) == 0)
                            {
                                String serviceName = args[3];
                                // Defaults used when args[4], args[5] or args[6] are absent, e.g.
                                // "ExecCommand StartStopWinServices stop Svc" uses
                                // RunningDetection, WinSvses and true.
                                String operateWhenService = "RunningDetection";
                                String configName = "WinSvses";
                                Boolean waitCustomPage = true;


                                // Optional arguments are positional. To set configName,
                                // operateWhenService must also be given, and so on for the later
                                // ones.
                                if (args.Length > 4)
                                {
                                    operateWhenService = args[4];
                                }

                                if (args.Length > 5)
                                {
                                    configName = args[5];
                                }

                                if (args.Length > 6)
                                {
                                    // Only the text true in any case gives true; "yes" or "1"
                                    // gives false without an error.
                                    waitCustomPage = String.Compare(args[6], "true", true) == 0;
                                }

                                ServiceHelper.StopWindowsServices(serviceName, operateWhenService, configName, waitCustomPage);
                            }
                            else if (String.Compare(args[2], "start", true) == 0)
                            {
                                Boolean waitCurrentCustomPage = true;

                                // For start, args[3] is a config name rather than the service name
                                // it holds for stop.
                                string configName = args[3];

                                if (args.Length > 4)
                                {
                                    waitCurrentCustomPage = String.Compare(args[4], "true", true) == 0;
                                }

                                ServiceHelper.ResumeWindowsServices(configName, waitCurrentCustomPage);
                            }
                        }
                    }
                    else if (String.Compare(taskName, CommandId.CreateWebsite.ToString(), true) == 0)
                    {
                        // Site name, folder and port must all be present at args[2] to args[4];
                        // otherwise the exit code is -9999.
                        if (args.Length > 4)
                        {
                            String siteName = args[2];
                            String dirPath = args[3];
                            String portNumber = args[4];

                            //Remove last character if it is a double quote mark
                            if (dirPath.EndsWith("\""))
                            {
                                // Same single trailing-quote trim as for the module folder.
                                dirPath = dirPath.Substring(0, dirPath.Length - 1);
                            }
                            
                            // The port is passed as the raw string; the create and delete website
                            // and virtual-directory calls here all pass null first and an empty
                            // string last.
                            result = IISHelper.CreateWebsite(null, siteName, dirPath, portNumber, "");                        
                        }
                        else
                        {
                            result = -9999;
                        }           
                    }
                    else if (String.Compare(taskName, CommandId.DeleteWebsite.ToString(), true) == 0)
                    {
                        if (args.Length > 2)
                        {
                            // Convert.ToInt32 throws on non-numeric text, which ends the process
                            // with an unhandled exception rather than a result code.
                            Int32 portNumber = Convert.ToInt32(args[2]);

                            // The site to delete is identified by its port number alone.
                            result = IISHelper.DeleteWebsite(null, portNumber, "");
                        }
                        else
                        {
                            result = -9999;
                        }  
                    }
                    else if (String.Compare(taskName, CommandId.CreateVDirectory.ToString(), true) == 0)
                    {
                        // Site name, virtual directory name and folder at args[2] to args[4]; a
                        // shorter list gives -9999.
                        if (args.Length > 4)
                        {
                            String siteName = args[2];
                            String vDirName = args[3];
                            String dirPath = args[4];

                            //Remove last character if it is a double quote mark
                            if (dirPath.EndsWith("\""))
                            {
                                dirPath = dirPath.Substring(0, dirPath.Length - 1);
                            }

                            result = IISHelper.CreateVirtualDirectory(null, siteName, vDirName, dirPath, "");
                        }
                        else
                        {
                            result = -9999;
                        }
                    }
                    else if (String.Compare(taskName, CommandId.DeleteVDirectory.ToString(), true) == 0)
                    {
                        if (args.Length > 3)
                        {
                            String siteName = args[2];
                            String vDirName = args[3];

                            result = IISHelper.DeleteVirtualDirectory(null, siteName, vDirName, "");
                        }
                        else
                        {
                            result = -9999;
                        }
                    }
                    else if (String.Compare(taskName, CommandId.InstallVirAppScriptMaps.ToString(), true) == 0)
                    {
                        if (args.Length > 3)
                        {
                            String siteName = args[2];
                            String vDirName = args[3];

                            // Unlike the other IIS calls here, no null or empty extra arguments
                            // are passed.
                            result = IISHelper.InstallScriptMaps(siteName, vDirName);

                        }
                        else
                        {
                            result = -9999;
                        }
                    }
                    else if (String.Compare(taskName, CommandId.InstSQLEngine.ToString(), true) == 0 ||
                             String.Compare(taskName, CommandId.InstSQLSSMS.ToString(), true) == 0)
                    {
                        if (args.Length > 2)
                        {
                            // Both SQL task names share this path and the task name itself is not
                            // passed on; every argument after the installer path is forwarded in
                            // order, e.g. InstSQLEngine setup.exe /Q /ACTION=Install passes [/Q,
                            // /ACTION=Install].
                            String installerFilePath = args[2];

                            List<string> options = new List<string>();

                            for (int i=3; i<args.Length; i++)
                            {
                                options.Add(args[i]);
                            }

                            result = SQLExprHelper.Install(installerFilePath, options.ToArray());
                        }
                        else
                        {
                            result = -9999;
                        }
                    } 
                    //Call to check if there is any pending file operation.
                    else if (String.Compare(taskName, CommandId.CheckPendingFileOpr.ToString(), true) == 0)
                    {
                        // Takes no further arguments; the helper's result is the exit code.
                        result = PendingOprCheckHelper.CheckPendingFileRenameOperations();
                    }
                    else if (String.Compare(taskName, CommandId.SetMimeType.ToString(), true) == 0)
                    {
                        // Needs exactly four values after the task name, and any other count gives
                        // -9; args[3] must be numeric, or Convert.ToInt32 throws.
                        if (args.Length==6)
                        {
                            result = IISHelper.SetMimeTypeProperty(args[2], Convert.ToInt32(args[3]), args[4], args[5]);
                        }
                        else
                        {
                            result = -9;
                        }
                    }
                    else if (String.Compare(taskName, CommandId.KillProcess.ToString(), true) == 0)
                    {
                        if (args.Length > 2)
                        {
                            String processName = args[2];
                            // GetProcessesByName takes the name without its .exe extension; when
                            // no process matches, the loop is skipped and the exit code stays 0.
                            Process[] procesesToKill = Process.GetProcessesByName(processName);

                            foreach (Process processToKill in procesesToKill)
                            {
                                processToKill.Kill();
                                // Waits for each process to end before killing the next, so all
                                // matches are gone when Main returns.
                                processToKill.WaitForExit();
                            }
                        }
                    }
                    else if (String.Compare(taskName, CommandId.CopyFile.ToString(), true) == 0)
                    {
                        // Missing arguments fall back to empty paths and failIfExists false, and
                        // these are still passed to FileHelper.CopyFile.
                        String srcFile = "";
                        String dstFile = "";
                        bool failIfExists = false;

                        if (args.Length > 2)
                        {
                            srcFile = args[2];
                        }
                        if (args.Length > 3)
                        {
                            dstFile = args[3];
                        }
                        if (args.Length > 4)
                        {                            
                            // Convert.ToBoolean accepts only true or false in any case, with
                            // surrounding whitespace; values such as 1 or yes throw
                            // FormatException.
                            failIfExists = Convert.ToBoolean(args[4]);
                        }

                        result = FileHelper.CopyFile(srcFile, dstFile, failIfExists);
                    }
                    else if (String.Compare(taskName, CommandId.InstallReportingService.ToString(), true) == 0)
                    {
                        String instanceName = "";
                        String reportServerUrl = "";
                        String maxAuthServerUrl = "";
                        String setupVersion = "";
                        bool useSSL = false;

                        // Instance name and both URLs are set together only when all three are
                        // present; with fewer than five arguments all three stay empty.
                        if (args.Length > 4)
                        {
                            instanceName = args[2];
                            reportServerUrl = args[3];
                            maxAuthServerUrl = args[4];
                        }
                        
                        if (args.Length > 5)
                        {
                            // Same true/false parsing rule as for CopyFile; useSSL is read only
                            // after the three leading values.
                            useSSL = System.Convert.ToBoolean(args[5]);
                        }
                        
                        if (args.Length > 6)
                        {
                            setupVersion = args[6];
                        }

                        result = ReportingServiceHelper.InstallMaximizerExtensionModules(instanceName, reportServerUrl, maxAuthServerUrl, useSSL,setupVersion);
                    }
                    else if (String.Compare(taskName, CommandId.UninstallReportingService.ToString(), true) == 0)
                    {
                        String instanceName = "";
                        String setupVersion = "";

                        // Both values are optional and default to empty strings, which are still
                        // passed to the helper.
                        if (args.Length > 2)
                        {
                            instanceName = args[2];
                        }

                        if (args.Length > 3)
                        {
                            setupVersion = args[3];
                        }

                        result = ReportingServiceHelper.UninstallMaximizerExtensionModules(instanceName, setupVersion);
                    }
                    //Call to query localized account names.
                    else if (String.Compare(taskName, CommandId.GetLocalizedAccountNames.ToString(), true) == 0)
                    {
                        // An empty path is passed when no output file is given.
                        String outputFile = "";

                        if (args.Length > 2)
                        {
                            outputFile = args[2];
                        }

                        result = ACLHelper.GetLocalizedAccountNames(outputFile);
                    }

                }
            }

            // Returned as the process exit code, e.g. -9999 when CreateWebsite lacks a required
            // argument.
            return result;

        }
    }
}
