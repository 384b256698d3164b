/*
 * Runs an unattended SQL Server setup for the VALRARIA instance. Install turns the "/" arguments
 * into SQLPara objects and sets aside the feature list and the print-only switch. It uses registry
 * keys and Windows services to decide whether an upgrade run is needed. If so, it extracts the
 * package into a new GUID folder on the system drive behind a progress dialog and runs setup with
 * upgrade arguments. It then cuts the feature list down to what is still missing and runs a new
 * install from the same extracted files. Built-in arguments are merged with the caller's by
 * parameter, the extraction folder is deleted at the end, and each setup run has a thread that
 * keeps trying to bring a security prompt forward.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using System.Text;
using Microsoft.Win32;
using System.Threading;
using System.ComponentModel;

namespace SetupHelper
{
    public class SQLExprHelper
    {
        public const string SQLExprVersion_2008 = "10.0.0.0";
        public const string SQLExprVersion_2008R2 = "10.50.0.0";
        /// <summary>
        /// SQLExprCurrentVersion is the target: an installed version that Helper.VerCompare ranks
        /// below it counts as a previous version, which makes Install do an upgrade run before any
        /// new install.
        /// </summary>
        public const string SQLExprCurrentVersion = SQLExprVersion_2008R2;

        [DllImport("user32.dll")]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        private static string GetSQLFeatureInstalledVersion(SQLFeature feature)
        {
            string ret = "0.0.0.0";
            switch (feature)
            {
                case SQLFeature.SQLEngine:
                    // The engine version key is built from the instance name. OpenSubKey returns
                    // null when the key is absent, which leaves ret at the sentinel.
                    RegistryKey key1 = Registry.LocalMachine.OpenSubKey(string.Format("SOFTWARE\\Microsoft\\Microsoft SQL Server\\{0}\\MSSQLServer\\CurrentVersion", "VALRARIA"));
                    if (key1 != null)
                    {
                        object val = key1.GetValue("CurrentVersion");
                        if (val != null)
                        {
                            ret = val.ToString();
                        }
                    }
                    break;
                case SQLFeature.SSMS:
                    // SSMS and BIDS are read from fixed paths that do not depend on the instance
                    // name, so only their presence on the machine matters.
                    RegistryKey key2 = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\100\\Tools\\Setup\\SQL_SSMS_Adv");
                    if (key2 != null)
                    {
                        object val = key2.GetValue("Version");
                        if (val != null)
                        {
                            ret = val.ToString();
                        }
                    }
                    break;
                case SQLFeature.RS:
                    // RS gets no registry lookup: whenever it is asked for, it reports
                    // SQLExprCurrentVersion.
                    ret = SQLExprCurrentVersion;
                    break;
                case SQLFeature.BIDS:
                    RegistryKey key3 = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\100\\BIDS\\Setup");
                    if (key3 != null)
                    {
                        object val = key3.GetValue("Version");
                        if (val != null)
                        {
                            ret = val.ToString();
                        }
                    }
                    break;
                default:
                    break;
            }
            return ret;
        }
        /// <summary>
        /// Looks through the local service list for "MSSQL$VALRARIA", compared case-insensitively
        /// because Compare's third argument is true. It returns the first match or null, and
        /// CheckFeatureInstalled reads null as not installed.
        /// </summary>
        private static ServiceController GetDbEngineService_Valraria()
        {
            string dbServiceName = string.Format("MSSQL${0}", "VALRARIA");
            ServiceController[] services = ServiceController.GetServices();
            foreach (ServiceController svc in services)
            {
                if (string.Compare(svc.ServiceName, dbServiceName, true) == 0)
                {
                    return svc;
                }
            }
            return null;
        }
        /// <summary>
        /// Same scan as GetDbEngineService_Valraria, but for the "ReportServer$VALRARIA" service
        /// name.
        /// </summary>
        private static ServiceController GetReportServerService_Valraria()
        {
            string svcname = string.Format("ReportServer${0}", "VALRARIA");
            ServiceController[] services = ServiceController.GetServices();
            foreach (ServiceController svc in services)
            {
                if (string.Compare(svc.ServiceName, svcname, true) == 0)
                {
                    return svc;
                }
            }
            return null;
        }

        /// <summary>
        /// The engine and RS count as installed when their service exists, whatever its version.
        /// SSMS and BIDS count when their registry version is not the sentinel. Any other feature,
        /// such as FullText, yields false.
        /// </summary>
        private static bool CheckFeatureInstalled(SQLFeature feature)
        {
            bool ret = false;
            switch (feature)
            {
                case SQLFeature.SQLEngine:
                    ret = (GetDbEngineService_Valraria() != null);
                    break;
                case SQLFeature.RS:
                    ret = (GetReportServerService_Valraria() != null);
                    break;
                case SQLFeature.SSMS:
                    ret = (GetSQLFeatureInstalledVersion(feature) != "0.0.0.0");
                    break;
                case SQLFeature.BIDS:
                    ret = (GetSQLFeatureInstalledVersion(feature) != "0.0.0.0");
                    break;
                default:
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Returns -1 in four cases: no /FEATURES argument, failed extraction for either pass, or
        /// an upgrade that exits with 0 but leaves features still outdated. Otherwise it returns
        /// the last setup exit code. A non-zero upgrade code skips the new-install pass and is
        /// returned as is.
        /// </summary>
        public static int Install(string setupFile, string[] args)
        {
            StringBuilder argsprint = new StringBuilder();
            foreach (string str in args)
            {
                argsprint.Append(" " + str);
            }
            // Logs the raw argument list before parsing, so arguments that are dropped later still
            // show in the log.
            Log.LogEntry(string.Format("SQLExprHelper.Install(\"{0}\", \"{1}\")", setupFile, argsprint.ToString()), EventLogEntryType.Information);
            List<SQLPara> clp = new List<SQLPara>();
            SQLPara_Feature pre_fl = null;
            SQLPara_GeneralNoValue pre_ppa = null;

            // Only items starting with "/" are parsed, and ones SQLPara.GetParameter returns null
            // for are dropped without a message. FEATURES and PRINTARGSONLY stay out of clp
            // because they steer this method rather than passing straight to setup. A repeated one
            // overwrites the earlier one.
            foreach (string item in args)
            {
                if (item.StartsWith("/"))
                {
                    SQLPara sp = SQLPara.GetParameter(item);
                    if (sp != null)
                    {
                        if (sp.Parameter == SQLParaDef.FEATURES)
                        {
                            pre_fl = (SQLPara_Feature)sp;
                        }
                        else if (sp.Parameter == SQLParaDef.PRINTARGSONLY)
                        {
                            pre_ppa = (SQLPara_GeneralNoValue)sp;
                        }
                        else
                        {
                            clp.Add(sp);
                        }
                    }
                }
            }
            if (pre_fl == null)
            {
                Log.LogEntry(string.Format("SQLExprHelper.Install failed. No SQL features defined for the setup."), EventLogEntryType.Error);
                return -1;
            }

            int exitcode = 0;
            string extractedFile = null;
            // Upgrade pass first. extractedFile is kept so the new-install pass below can reuse
            // the same folder without extracting again.
            if (CheckIfUpgradeInstallationNeeded(pre_fl))
            {
                extractedFile = ExtractSetupFiles(setupFile);
                if (!string.IsNullOrEmpty(extractedFile))
                {
                    exitcode = ExecUpgradeInstall(extractedFile, pre_fl, clp, pre_ppa != null);
                    if (exitcode == 0 && CheckIfUpgradeInstallationNeeded(pre_fl))
                    {
                        //shouldn't upgrade; but still need upgrading!
                        //this is not usual; could be caused by the setup doesn't allow perform some of the upgrades! Just leave it!
                        exitcode = -1;
                    }
                }
                else
                {
                    // Can't extract properly! Cannot install!
                    exitcode = -1;
                }
            }
            // exitcode is 0 here either when no upgrade was needed or when the upgrade ran
            // cleanly. CheckSQLInstallFeatures then rewrites pre_fl.Values in place, so an empty
            // list means nothing is left to install and 0 is returned.
            if (exitcode == 0)
            {
                CheckSQLInstallFeatures(pre_fl);
                if (pre_fl.Values.Count > 0)
                {
                    if (string.IsNullOrEmpty(extractedFile))
                    {
                        extractedFile = ExtractSetupFiles(setupFile);
                    }
                    if (!string.IsNullOrEmpty(extractedFile))
                    {
                        // pre_fl now holds only the missing features, and ExecNewInstall passes it
                        // to setup as the feature parameter.
                        exitcode = ExecNewInstall(extractedFile, pre_fl, clp, pre_ppa != null);
                    }
                    else
                    {
                        //don't extract the setup files, no installation! fail!
                        exitcode = -1;
                    }
                }
            }
            // A package that extracted nothing left no folder to clean up.
            if(!string.IsNullOrEmpty(extractedFile) && Directory.Exists(Path.GetDirectoryName(extractedFile)))
            {
                //clean up the extract files from the temp folder
                string rootDir = Path.GetDirectoryName(extractedFile);
                // extractedFile is setup.exe inside the GUID folder, so its directory is the whole
                // extraction root and is removed recursively. This happens in print-only mode as
                // well, since extraction still took place.
                Directory.Delete(rootDir, true);
            }
            return exitcode;
        }

        /// <summary>
        /// Returns true when any requested feature is installed at a version Helper.VerCompare
        /// ranks below SQLExprCurrentVersion. The loop does not stop at the first hit, so every
        /// outdated feature gets logged. For example, an engine key reading SQLExprVersion_2008
        /// would be an upgrade case when VerCompare ranks it below SQLExprVersion_2008R2.
        /// </summary>
        public static bool CheckIfUpgradeInstallationNeeded(SQLPara_Feature features)
        {
            bool ret = false;
            foreach (SQLFeature feature in features.Values)
            {
                if (feature == SQLFeature.SQLEngine)
                {
                    //need to check if the previous version of the SQL DB engine is installed
                    if (CheckFeatureInstalled(SQLFeature.SQLEngine) && (Helper.VerCompare(GetSQLFeatureInstalledVersion(SQLFeature.SQLEngine), SQLExprCurrentVersion) < 0))
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Previous version ({0}) of Valraria database engine is installed.", GetSQLFeatureInstalledVersion(SQLFeature.SQLEngine)), EventLogEntryType.Information);
                        ret = true;
                    }
                }
                else if (feature == SQLFeature.RS)
                {
                    //need to check if the previous version of reporting services is installed
                    if (CheckFeatureInstalled(SQLFeature.RS) && Helper.VerCompare(GetSQLFeatureInstalledVersion(SQLFeature.RS), SQLExprCurrentVersion) < 0)
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Previous version ({0}) of Valraria report server is installed.", GetSQLFeatureInstalledVersion(SQLFeature.RS)), EventLogEntryType.Information);
                        ret = true;
                    }
                }
                else if (feature == SQLFeature.BIDS)
                {
                    //need to check if the previous version of Business Intelligence Development Studio is installed
                    string version = GetSQLFeatureInstalledVersion(SQLFeature.BIDS);
                    // BIDS has no service, so the sentinel check stands in for the installed test
                    // before the version comparison.
                    if (version != "0.0.0.0" && Helper.VerCompare(version, SQLExprCurrentVersion) < 0)
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Previous version ({0}) of SQL Server Business Intelligence Development Studio is installed.", GetSQLFeatureInstalledVersion(SQLFeature.BIDS)), EventLogEntryType.Information);
                        ret = true;
                    }
                }
                else if (feature == SQLFeature.SSMS)
                {
                    //need to check if the previous version of SQL Server Management Studio is installed
                    string version = GetSQLFeatureInstalledVersion(SQLFeature.SSMS);
                    if (version != "0.0.0.0" && Helper.VerCompare(version, SQLExprCurrentVersion) < 0)
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Previous version ({0}) of SQL Server Management Studio is installed.", GetSQLFeatureInstalledVersion(SQLFeature.SSMS)), EventLogEntryType.Information);
                        ret = true;
                    }
                }
            }
            return ret;
        }
        /// <summary>
        /// Filters features.Values down to the features not yet installed and logs the ones already
        /// there. Features outside the four checked here, such as FullText, are always kept because
        /// nothing here can detect them.
        /// </summary>
        public static void CheckSQLInstallFeatures(SQLPara_Feature features)
        {
            List<SQLFeature> newFeatures = new List<SQLFeature>();

            foreach (SQLFeature feature in features.Values)
            {
                if (feature == SQLFeature.SQLEngine)
                {
                    //need to check if the SQL DB engine is already installed
                    if (CheckFeatureInstalled(SQLFeature.SQLEngine))
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Current version ({0}) of Valraria database engine is installed.", GetSQLFeatureInstalledVersion(SQLFeature.SQLEngine)), EventLogEntryType.Information);
                    }
                    else
                    {
                        newFeatures.Add(feature);
                    }
                }
                else if (feature == SQLFeature.RS)
                {
                    //need to check if the new version of reporting services is already installed
                    if (CheckFeatureInstalled(SQLFeature.RS))
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Current version ({0}) of Valraria report server is installed.", GetSQLFeatureInstalledVersion(SQLFeature.RS)), EventLogEntryType.Information);
                    }
                    else
                    {
                        newFeatures.Add(feature);
                    }
                }
                else if (feature == SQLFeature.BIDS)
                {
                    //need to check if Business Intelligence Development Studio is installed
                    string version = GetSQLFeatureInstalledVersion(SQLFeature.BIDS);
                    if (version != "0.0.0.0")
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Current version ({0}) of SQL Server Business Intelligence Development Studio is installed.", GetSQLFeatureInstalledVersion(SQLFeature.BIDS)), EventLogEntryType.Information);
                    }
                    else
                    {
                        newFeatures.Add(feature);
                    }
                }
                else if (feature == SQLFeature.SSMS)
                {
                    //need to check if SSMS is installed
                    string version = GetSQLFeatureInstalledVersion(SQLFeature.SSMS);
                    if (version != "0.0.0.0")
                    {
                        Log.LogEntry(string.Format("SQLExprHelper.Install: Current version ({0}) of SQL Server Management Studio is installed.", GetSQLFeatureInstalledVersion(SQLFeature.SSMS)), EventLogEntryType.Information);
                    }
                    else
                    {
                        newFeatures.Add(feature);
                    }
                }
                else
                {
                    newFeatures.Add(feature);
                }
            }
            //if only fulltext is installed, just clear the list
            if (newFeatures.Count == 1 && newFeatures[0] == SQLFeature.FullText)
            {
                newFeatures.Clear();
            }
            // Clearing and refilling the same list object means Install and ExecNewInstall see the
            // pruned set through the pre_fl they already hold.
            features.Values.Clear();
            features.Values.AddRange(newFeatures);
        }

        /// <summary>
        /// Extracts the package into a new folder and returns the path where setup.exe is expected,
        /// or null when the progress dialog does not end with OK. Install treats null as failure.
        /// </summary>
        public static string ExtractSetupFiles(string setupFile)
        {
            // The folder is the system drive's root plus a GUID. For example, a system folder of
            // C:\Windows\system32 gives C:\ followed by the GUID text. The new GUID keeps each
            // extraction apart from earlier runs.
            string rootDir = Path.GetPathRoot(Environment.GetFolderPath(Environment.SpecialFolder.System)) + Guid.NewGuid().ToString();
            BackgroundWorker bw = new BackgroundWorker();
            bw.DoWork += new DoWorkEventHandler(fileExtractor_DoWork);
            bw.RunWorkerCompleted += new RunWorkerCompletedEventHandler(fileExtractor_RunWorkerCompleted);

            // The order matters: fileExtractor_DoWork reads index 0 as the package and index 1 as
            // the target folder.
            List<string> args = new List<string>();
            args.Add(setupFile);
            args.Add(rootDir);

            Forms.FrmBackgroundWorker frm = new Forms.FrmBackgroundWorker(bw, args, "Extracting files...", string.Format("Extracting SQL Express 2008 Server R2 setup files to \"{0}\" folder.", rootDir));
            if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // The path is built, not checked here. fileExtractor_DoWork only logs whether
                // setup.exe appeared.
                return rootDir + "\\setup.exe";
            }
            return null;
        }
        static void fileExtractor_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error == null && !e.Cancelled)
            {
            }
        }
        /// <summary>
        /// Runs on the BackgroundWorker. It starts the package with /x:"folder" /q, waits for it to
        /// exit, then logs whether setup.exe landed in the target folder. A missing file is logged
        /// but does not throw.
        /// </summary>
        static void fileExtractor_DoWork(object sender, DoWorkEventArgs e)
        {
            List<string> args = e.Argument as List<string>;
            string filename = args[0];
            string rootDir = args[1];

            Process proc = new Process();
            proc.StartInfo.FileName = filename;
            proc.StartInfo.Arguments = string.Format("/x:\"{0}\" /q", rootDir);
            try
            {
                proc.Start();
                proc.WaitForExit();
                string extractedSetupFile = string.Format("{0}\\setup.exe", rootDir);
                if (File.Exists(extractedSetupFile))
                {
                    Log.LogEntry(string.Format("SQLExprHelper.Install has extracted setup files to \"{0}\" folder.", rootDir), EventLogEntryType.Information);
                }
                else
                {
                    Log.LogEntry(string.Format("SQLExprHelper.Install failed to extracted setup files to \"{0}\" folder.", rootDir), EventLogEntryType.Error);
                }
            }
            catch (Exception ex)
            {
                Log.LogEntry(ex);
                // Rethrowing after logging sends the failure to the RunWorkerCompleted event's
                // Error property.
                throw ex;
            }
        }
        /// <summary>
        /// Before the upgrade, sets Enabled to 1 under the named-pipe key of MSSQL10_50.VALRARIA if
        /// that key exists. The second OpenSubKey argument opens it for writing. It then builds the
        /// fixed upgrade arguments, and the order in which they are added becomes their order on
        /// the command line.
        /// </summary>
        public static int ExecUpgradeInstall(string setupFile, SQLPara_Feature features, List<SQLPara> paraList, bool printArgsOnly)
        {
            //temporary change to allow Named Pipes for data access for the Valraria SQL Server
            RegistryKey key = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\MSSQL10_50.VALRARIA\\MSSQLServer\\SuperSocketNetLib\\Np", true);
            if (key != null)
            {
                key.SetValue("Enabled", 1, RegistryValueKind.DWord);
                key.Close();
            }

            List<SQLPara> clp = new List<SQLPara>();
            // Upgrade action, license acceptance and progress display are always sent. Caller
            // parameters can replace them only by matching the same Parameter.
            clp.Add(new SQLPara_Action(SQLPara_Action.ValueDef.Upgrade));
            clp.Add(new SQLPara_GeneralNoValue(SQLParaDef.IACCEPTSQLSERVERLICENSETERMS, SQLParaCategory.Control));
            clp.Add(new SQLPara_GeneralNoValue(SQLParaDef.INDICATEPROGRESS, SQLParaCategory.Control));
            //instance id and name need to set for both feature upgrades and new installation, since the path will be different for each version
            if (features.Values.Contains(SQLFeature.RS) || features.Values.Contains(SQLFeature.SQLEngine))
            {
                clp.Add(new SQLPara_InstanceName("VALRARIA"));
                clp.Add(new SQLPara_InstanceID("VALRARIA"));
            }
            clp.Add(new SQLPara_IsSvcAccount());
            clp.Add(new SQLPara_GeneralNoValue(SQLParaDef.Quiet, SQLParaCategory.Control));
            // Passing null makes SQLPara_SkipRules fall back to "RebootRequiredCheck".
            clp.Add(new SQLPara_SkipRules(null));

            // features itself is never added to clp, so the upgrade command carries no feature
            // list. A caller FEATURES argument was taken out by Install and cannot come back
            // through paraList.
            List<SQLPara> finalPara = GetFinalSetupParameters(clp, paraList);
            return ExecSetup(setupFile, GetSetupArgs(finalPara), printArgsOnly);
        }

        /// <summary>
        /// Builds the new-install arguments from the pruned feature list. Instance name and ID are
        /// added only when the engine or RS is present. Service account, startup type, security, sa
        /// password and filestream settings are added for the engine, and RS service settings for
        /// RS.
        /// </summary>
        public static int ExecNewInstall(string setupFile, SQLPara_Feature features, List<SQLPara> paraList, bool printArgsOnly)
        {
            List<SQLPara> clp = new List<SQLPara>();
            clp.Add(new SQLPara_Action(SQLPara_Action.ValueDef.Install));
            // The SQLPara_Feature passed in is added directly, so its pruned Values become the
            // setup feature list.
            clp.Add(features);
            clp.Add(new SQLPara_IsSvcAccount());
            clp.Add(new SQLPara_TcpEnabled());
            clp.Add(new SQLPara_NpEnabled());
            if (features.Values.Contains(SQLFeature.SQLEngine) || features.Values.Contains(SQLFeature.RS))
            {
                clp.Add(new SQLPara_InstanceName("VALRARIA"));
                clp.Add(new SQLPara_InstanceID("VALRARIA"));
            }
            if (features.Values.Contains(SQLFeature.SQLEngine))
            {
                clp.Add(new SQLPara_FileStreamLevel());
                clp.Add(new SQLPara_AddCurrentUserAsSQLAdmin());
                clp.Add(new SQLPara_SQLSvcAccount());
                clp.Add(new SQLPara_SQLSvcStartupType());
                clp.Add(new SQLPara_SecurityMode());
                clp.Add(new SQLPara_SaPwd());
            }
            if (features.Values.Contains(SQLFeature.RS))
            {
                clp.Add(new SQLPara_RsSvcAccount());
                clp.Add(new SQLPara_RsSvcStartupType());
            }
            clp.Add(new SQLPara_SkipRules(null));
            clp.Add(new SQLPara_GeneralNoValue(SQLParaDef.IACCEPTSQLSERVERLICENSETERMS, SQLParaCategory.Control));
            // QuietSimple is used here, where the upgrade path uses Quiet.
            clp.Add(new SQLPara_GeneralNoValue(SQLParaDef.QuietSimple, SQLParaCategory.Control));

            List<SQLPara> finalPara = GetFinalSetupParameters(clp, paraList);
            int exitCode = ExecSetup(setupFile, GetSetupArgs(finalPara), printArgsOnly);
            // RS installed without the engine in the same run gets an extra configuration pass on
            // a worker dialog. exitCode >= 0 also lets through positive setup codes. If the dialog
            // does not end with OK, only a warning is shown and the returned code stays the same.
            if (exitCode >= 0 && features.Values.Contains(SQLFeature.RS) && !features.Values.Contains(SQLFeature.SQLEngine))
            {
                //need to start configure report server
                BackgroundWorker bw = new BackgroundWorker();
                bw.DoWork += new DoWorkEventHandler(rsCfgWorker_DoWork);
                bw.RunWorkerCompleted += new RunWorkerCompletedEventHandler(rsCfgWorker_RunWorkerCompleted);
                Forms.FrmBackgroundWorker frm = new Forms.FrmBackgroundWorker(bw, null, "Reporting Services Configuration", "Configuring SQL Server Reporting Services...");
                if (frm.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {
                    //report the error to the user
                    System.Windows.Forms.MessageBox.Show("The SQL Server Reporting Services cannot be configured properly this time.\nPlease run the Reporting Services Configuration Manager later.", "Reporting Services Configuration", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }
            return exitCode;
        }
        static void rsCfgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
        }
        /// <summary>
        /// Throwing turns a false from ReportingServiceHelper.ConfigureReportingServices into a
        /// worker error, which then shows up in the completed event's Error property.
        /// </summary>
        static void rsCfgWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            if (!ReportingServiceHelper.ConfigureReportingServices())
            {
                throw new Exception("There's error(s) in configuring the SQL Server Reporting Services.");
            }
        }
        /// <summary>
        /// Walks the defaults in order. Each passed parameter with the same Parameter replaces the
        /// default, and several matches add several entries. Otherwise the default stays. Passed
        /// parameters that match no default are dropped. Example: defaults [Action, Quiet] and
        /// passed [Quiet', Foo] give [Action, Quiet'].
        /// </summary>
        public static List<SQLPara> GetFinalSetupParameters(List<SQLPara> predefinedParas, List<SQLPara> passedParas)
        {
            List<SQLPara> ret = new List<SQLPara>();

            foreach (SQLPara sp1 in predefinedParas)
            {
                bool added = false;
                foreach (SQLPara sp2 in passedParas)
                {
                    if (sp1.Parameter == sp2.Parameter)
                    {
                        ret.Add(sp2);
                        added = true;
                    }
                }
                if (!added)
                {
                    ret.Add(sp1);
                }
            }
            return ret;
        }
        /// <summary>
        /// Joins each parameter's ToString output with single spaces and no leading space. An empty
        /// list gives an empty string.
        /// </summary>
        public static string GetSetupArgs(List<SQLPara> paraList)
        {
            StringBuilder ret = new StringBuilder();
            foreach (SQLPara sp in paraList)
            {
                if (ret.Length > 0)
                {
                    ret.Append(" ");
                }
                ret.Append(sp.ToString());
            }
            return ret.ToString();
        }

        /// <summary>
        /// Checks the listed package file names every 500 ms until
        /// Helper.ActivateSecurityWarningDialog reports success. The loop has no exit of its own,
        /// so ExecSetup ends the thread with Abort.
        /// </summary>
        public static void MonitorSecurityDialog()
        {
            List<string> allAppNames = new List<string>();
            allAppNames.Add("SQLEXPR32_x86_ENU.exe");
            allAppNames.Add("SQLEXPR_x64_ENU.exe");

            allAppNames.Add("SQLManagementStudio_x64_ENU.exe");
            allAppNames.Add("SQLManagementStudio_x86_ENU.exe");

            allAppNames.Add("SQLEXPRADV_x86_ENU.exe");
            while (!Helper.ActivateSecurityWarningDialog(allAppNames))
            {
                System.Threading.Thread.Sleep(500);
            }
        }
        /// <summary>
        /// Logs the full command line first, so print-only mode still records the arguments, then
        /// returns 0 without starting anything. Otherwise it returns the process exit code, or
        /// -1111 when starting or waiting throws.
        /// </summary>
        public static int ExecSetup(string setupFile, string args, bool printArgsOnly)
        {
            Log.LogEntry(string.Format("SQLExprHelper.Install: {0} {1}", setupFile, args), EventLogEntryType.Information);
            if (printArgsOnly)
            {
                //don't need to run the setup, just print out all parameters and return!
                return 0;
            }

            //it may create timing problem (race condition) for the thread to monitor security dialog box and the process to startup when security prompt may not be popped up
            //I give it a chance for the process to popup the first example, if it doesn't pop up (it's a rare case) within the 500ms period, then there'll be a delay for the prompt and may need the wizard user to activate it.
            Process proc = new Process();
            // CreateNoWindow false and a Normal window style keep the setup UI visible.
            proc.StartInfo.FileName = setupFile;
            proc.StartInfo.CreateNoWindow = false;
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
            proc.StartInfo.Arguments = args;
            int exitCode = 0;
            // The monitor thread is started just before the process, so it is already polling when
            // the process launches.
            Thread detectThd = new Thread(new ThreadStart(MonitorSecurityDialog));
            try
            {
                detectThd.Start();
                proc.Start();
                detectThd.Abort();
                proc.WaitForExit();
                detectThd.Join();
                exitCode = proc.ExitCode;
            }
            catch (Exception ex)
            {
                // The monitor polls until a window shows: it ends here too when setup did not start.
                detectThd.Abort();
                Log.LogEntry(ex);
                // -1111 sets this failure apart from -1, which Install uses for its own failures,
                // and from the 0 returned on success.
                exitCode = -1111; //unlikely return code
            }
            Log.LogEntry(string.Format("SQLExprHelper.Install: exit code = {0}", exitCode), EventLogEntryType.Information);
            return exitCode;
        }
    }
}
