/*
 * Runs SetupHelper tasks either in this process through JobTests.Run or as a separate mono process
 * through RunExe, then checks what they left behind: services.txt and setup.log in the host
 * folder, the report server config files, ini values and registry keys. The constructor gives each
 * test a new host folder and points WINHOST_DIR at it. That variable is process-wide, so it must
 * be set before a task runs, and the child processes RunExe starts inherit it. Within a test,
 * later task calls depend on state that the earlier calls stored.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml;
using Microsoft.Win32;
using Xunit;

namespace SetupHelper.Tests
{
    /// <summary>
    /// The service, SQL Server and report server tasks on the stand-in host (stubs/WinHost, stubs/SqlSetup),
    /// whose state is in the folder WINHOST_DIR names. The tasks that build Windows paths run as the
    /// program itself under mono with MONO_IOMAP=all, each test with a host and a registry of its own.
    /// </summary>
    public class HostTaskTests
    {
        private static readonly string Package = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(HostTaskTests).Assembly.Location),
            "../../../../../stubs/SqlSetup/bin/Debug/net48/SQLEXPR_x64_ENU.exe"));
        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own host folder and so
        /// its own services.txt, setup.log and registry. The folder name also makes the ini section
        /// names in the service test unique.
        /// </summary>
        private readonly string host = Path.Combine(JobTests.Dir, "host." + Guid.NewGuid().ToString("N"));

        public HostTaskTests()
        {
            Directory.CreateDirectory(host);
            // The variable is set in this process, so both the in-process JobTests.Run and the
            // child processes of RunExe see this test's host folder.
            System.Environment.SetEnvironmentVariable("WINHOST_DIR", host);
        }

        private int RunExe(params string[] args)
        {
            // Runs the assembly that defines FileHelper under mono and wraps each argument in
            // double quotes, so arguments with spaces such as "NT AUTHORITY" paths stay whole.
            ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + typeof(FileHelper).Assembly.Location + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")));
            psi.UseShellExecute = false;
            // MONO_IOMAP=all lets the Windows-style paths the tasks build, with backslashes and
            // differing case, resolve on the Unix file system.
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
            // Mono keeps its registry in files; pointing it into the host folder gives each child
            // process run a registry that belongs to this test only.
            psi.EnvironmentVariables["MONO_REGISTRY_PATH"] = Path.Combine(host, "registry");
            using (Process p = Process.Start(psi))
            {
                // Waits at most 120000 ms, two minutes, so a hung task fails the assertion instead
                // of blocking the run.
                Assert.True(p.WaitForExit(120000));
                return p.ExitCode;
            }
        }

        private string HostFile(string name)
        {
            string path = Path.Combine(host, name);
            // A file not yet written reads as an empty string rather than throwing, so the checks
            // that follow fail as assertions.
            return File.Exists(path) ? File.ReadAllText(path) : "";
        }

        [Fact]
        public void StartStopWinServicesStopsWhatRunsAndStartsWhatItRemembers()
        {
            string a = "A" + Path.GetFileName(host), b = "B" + Path.GetFileName(host);
            File.WriteAllText(Path.Combine(host, "services.txt"), "Web=Running\nSpool=Stopped\nMail=Running\n");
            // With RunningDetection, section a remembers only services found running: Web, not the
            // stopped Spool. The unknown NoSuch does not make the task fail, since it still
            // returns 0.
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "stop", "Web,Spool,NoSuch", "RunningDetection", a, "false"));
            Assert.Contains("Web=Stopped", HostFile("services.txt"));
            // Always records Spool under section b even though Spool is already stopped, as the
            // later read of Services in section b shows.
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "stop", "Spool", "Always", b, "false"));
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "start", a));
            // Starting a restarts Web only. Spool stays stopped and Mail is untouched, so the file
            // matches its first content exactly, line order included.
            Assert.Equal("Web=Running\nSpool=Stopped\nMail=Running\n", HostFile("services.txt"));
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "start", a, "false"));
            Assert.Contains("Spool=Stopped", HostFile("services.txt"));

            // Without the running check a stopped service is remembered too; one that fails to start stays remembered.
            File.WriteAllText(Path.Combine(host, "services.txt"), "Web=Running\n");
            // services.txt now lists only Web, so Spool cannot be found and started. The task
            // still returns 0 and keeps Spool in the Services value of section b.
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "start", b, "false"));
            Assert.Equal("Spool", INIHelper.ReadValue(Program.RunningINIFile, b, "Services"));
            File.WriteAllText(Path.Combine(host, "services.txt"), "Spool=Stopped\n");
            // With Spool present and stopped, the start succeeds, it becomes Running, and the
            // Services value of section b is cleared to an empty string.
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "start", b, "false"));
            Assert.Equal("Spool=Running\n", HostFile("services.txt"));
            Assert.Equal("", INIHelper.ReadValue(Program.RunningINIFile, b, "Services"));

            // A stop with no service list and no section still returns 0 and leaves services.txt
            // unchanged.
            Assert.Equal(0, JobTests.Run("ExecCommand", "StartStopWinServices", "stop"));
            Assert.Equal("Spool=Running\n", HostFile("services.txt"));
        }

        [Fact]
        public void InstallSkipsInstalledFeaturesAndTheReportServerPageFindsTheUrls()
        {
            // A package that extracts no setup: setup cannot start (-1111), and the task ends.
            Assert.Equal(169, RunExe("ExecCommand", "InstSQLEngine", "/bin/true", "/FEATURES=SQLEngine"));
            // This SSMS-only install becomes the first line of setup.log. It shows the arguments
            // the task adds on its own, among them /TCPENABLED=1 and /NPENABLED=1.
            Assert.Equal(0, RunExe("ExecCommand", "InstSQLSSMS", Package, "/FEATURES=SSMS"));
            Assert.Equal(0, RunExe("ExecCommand", "InstSQLEngine", Package, "/FEATURES=SQLEngine,RS,SSMS", "/SAPWD=Pw#1", "/PRINTARGSONLY"));
            // Only one line is in setup.log, so the /PRINTARGSONLY run above added no setup run.
            Assert.Single(HostFile("setup.log").Trim().Split('\n'));
            // SSMS is left out of this run's /FEATURES because the earlier run installed it.
            // /TCPENABLED=0 replaces the default 1, and /SAPWD brings /SECURITYMODE=SQL with it.
            Assert.Equal(0, RunExe("ExecCommand", "InstSQLEngine", Package, "/FEATURES=SQLEngine,RS,SSMS", "/SAPWD=Pw#1", "/TCPENABLED=0"));
            string[] runs = HostFile("setup.log").Trim().Split('\n');
            Assert.Equal("/ACTION=Install /FEATURES=SSMS /ISSVCACCOUNT=NT AUTHORITY\\NETWORK SERVICE /TCPENABLED=1 /NPENABLED=1 " +
                "/SKIPRULES=RebootRequiredCheck /IACCEPTSQLSERVERLICENSETERMS /QuietSimple", runs[0]);
            Assert.StartsWith("/ACTION=Install /FEATURES=SQLEngine,RS /ISSVCACCOUNT=NT AUTHORITY\\NETWORK SERVICE /TCPENABLED=0 /NPENABLED=1 " +
                "/INSTANCENAME=VALRARIA /INSTANCEID=VALRARIA /FILESTREAMLEVEL=1", runs[1]);
            Assert.Contains(" /SECURITYMODE=SQL /SAPWD=Pw#1 ", runs[1]);
            Assert.Contains("MSSQL$VALRARIA=Running", HostFile("services.txt"));
            Assert.Contains("ReportServer$VALRARIA=Running", HostFile("services.txt"));

            // Both the bare /Q and the misspelled feature SQLEngin end with 255, and the line
            // count that follows shows neither reached setup.
            Assert.Equal(255, RunExe("ExecCommand", "InstSQLEngine", Package, "/Q"));
            Assert.Equal(255, RunExe("ExecCommand", "InstSQLEngine", Package, "/FEATURES=SQLEngin"));
            Assert.Equal(2, HostFile("setup.log").Trim().Split('\n').Length);

            string ini = INIHelper.GetIniFile(Program.WizardPageId.MaxSSRSSettings);
            // The page's ini is deleted, so RsServerURL has to be written anew by this run.
            File.Delete(ini);
            Assert.Equal(0, RunExe("ShowDialog", "MaxSSRSSettings", "/u"));
            Assert.Equal(string.Format("http://{0}:80/ReportServer_VALRARIA", System.Environment.MachineName), INIHelper.ReadValue(ini, "MaxSSRSSettings", "RsServerURL"));
        }

        [Fact]
        public void ExtensionInstallEditsTheConfigsAfterBackingThemUpAndUninstallRestoresThem()
        {
            Assert.Equal(0, RunExe("ExecCommand", "InstSQLEngine", Package, "/FEATURES=SQLEngine,RS"));
            // Climbs five folders from the package's folder, stubs/SqlSetup/bin/Debug/net48, back
            // to the repository root, where the unedited config files are kept.
            string original = Path.Combine(Path.GetDirectoryName(Package), "../../../../../tests/SetupHelper.Tests/ReportServerFolder");
            string rs = Path.Combine(host, "MSRS10_50.VALRARIA", "Reporting Services");
            string[] files = { "ReportManager/web.config", "ReportManager/rsmgrpolicy.config", "ReportServer/rsreportserver.config", "ReportServer/rssrvpolicy.config", "ReportServer/web.config" };
            foreach (string f in files)
            {
                // File.Copy creates no folders and does not overwrite. The ReportManager and
                // ReportServer folders under rs must therefore already exist from the install
                // above, and must not yet hold these files.
                File.Copy(Path.Combine(original, f), Path.Combine(rs, f));
            }

            // An instance name that the host does not know ends the task with 255.
            Assert.Equal(255, RunExe("ExecCommand", "InstallReportingService", "NOSUCH", "http://rs", "http://auth"));
            // Installed twice (a repair): the backups keep the originals.
            Assert.Equal(0, RunExe("ExecCommand", "InstallReportingService", "VALRARIA", "http://rs/ReportServer", "http://auth/svc", "true", "9"));
            Assert.Equal(0, RunExe("ExecCommand", "InstallReportingService", "VALRARIA", "http://rs/ReportServer", "http://auth/svc", "true", "9"));
            foreach (string f in files)
            {
                // The backup folder's name takes the last argument, 9, as in cfg.backup_9. It sits
                // beside each edited file.
                string backup = Path.Combine(rs, Path.GetDirectoryName(f), "cfg.backup_9", Path.GetFileName(f));
                Assert.Equal(File.ReadAllText(Path.Combine(original, f)), File.ReadAllText(backup));
                // Every live config differs from its original after the install, while the backup
                // still equals the original.
                Assert.NotEqual(File.ReadAllText(Path.Combine(original, f)), File.ReadAllText(Path.Combine(rs, f)));
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.Combine(rs, "ReportManager/web.config"));
            Assert.Equal("false", doc.SelectSingleNode("//identity/@impersonate").Value);
            Assert.Equal("RS_VALRARIA", doc.SelectSingleNode("//add[@key='ReportServerInstance']/@value").Value);
            doc.Load(Path.Combine(rs, "ReportServer/rsreportserver.config"));
            Assert.Equal("Custom", doc.SelectSingleNode("/Configuration/Authentication/AuthenticationTypes").InnerXml.Trim('<', '/', '>', ' '));
            Assert.Equal("http://rs/ReportServer", doc.SelectSingleNode("//UI/ReportServerUrl").InnerText);
            Assert.Equal("True", doc.SelectSingleNode("//UI/CustomAuthenticationUI/UseSSL").InnerText);
            Assert.Equal("True", doc.SelectSingleNode("//Authentication/Extension/Configuration/MaximizerAuthentication/MaintenanceMode").InnerText);
            doc.Load(Path.Combine(rs, "ReportServer/rssrvpolicy.config"));
            // The new code group is placed right after the one for $CodeGen$. It grants FullTrust
            // to a path under rs\ReportServer\bin, built with backslashes.
            XmlNode added = doc.SelectSingleNode("//CodeGroup[IMembershipCondition/@Url='$CodeGen$/*']").NextSibling;
            Assert.Equal("FullTrust", added.Attributes["PermissionSetName"].Value);
            Assert.StartsWith(rs + "\\ReportServer\\bin\\", added.SelectSingleNode("IMembershipCondition/@Url").Value);
            doc.Load(Path.Combine(rs, "ReportServer/web.config"));
            Assert.Equal("Forms", doc.SelectSingleNode("//authentication/@mode").Value);
            Assert.Equal("?", doc.SelectSingleNode("//authorization/deny/@users").Value);
            Assert.Contains("ReportServer$VALRARIA=Running", HostFile("services.txt"));

            // Backup number 8 was never made, so uninstall returns 1. With 9 it restores the
            // files, and the backup folder goes away afterwards.
            Assert.Equal(1, RunExe("ExecCommand", "UninstallReportingService", "VALRARIA", "8"));
            Assert.Equal(0, RunExe("ExecCommand", "UninstallReportingService", "VALRARIA", "9"));
            foreach (string f in files.Take(4))
            {
                Assert.Equal(File.ReadAllText(Path.Combine(original, f)), File.ReadAllText(Path.Combine(rs, f)));
            }
            // The code restores ReportServer\Web.config: the same file on Windows, another one here.
            Assert.Equal(File.ReadAllText(Path.Combine(original, files[4])), File.ReadAllText(Path.Combine(rs, "ReportServer/Web.config")));
            Assert.False(Directory.Exists(Path.Combine(rs, "ReportServer", "cfg.backup_9")));
        }

        [Fact]
        public void FeaturesAreUpgradedWhenOlderAndLeftOutWhenInstalled()
        {
            // The engine instance VALRARIA is marked as running, and the registry below holds
            // version 10.50.1600.1 for the engine and SSMS and 10.0.1600.22 for BIDS.
            File.WriteAllText(Path.Combine(host, "services.txt"), "MSSQL$VALRARIA=Running\n");
            const string sql = @"SOFTWARE\Microsoft\Microsoft SQL Server\";
            Registry.LocalMachine.CreateSubKey(sql + @"VALRARIA\MSSQLServer\CurrentVersion").SetValue("CurrentVersion", "10.50.1600.1");
            Registry.LocalMachine.CreateSubKey(sql + @"100\Tools\Setup\SQL_SSMS_Adv").SetValue("Version", "10.50.1600.1");
            Registry.LocalMachine.CreateSubKey(sql + @"100\BIDS\Setup").SetValue("Version", "10.0.1600.22");

            SQLPara_Feature features = (SQLPara_Feature)SQLPara.GetParameter("/FEATURES=SQLEngine,SSMS,FullText");
            // With the engine at 10.50, this list needs no upgrade. CheckSQLInstallFeatures then
            // removes all three features, FullText included.
            Assert.False(SQLExprHelper.CheckIfUpgradeInstallationNeeded(features));
            SQLExprHelper.CheckSQLInstallFeatures(features);
            Assert.Empty(features.Values);

            features = (SQLPara_Feature)SQLPara.GetParameter("/FEATURES=BIDS,RS,FullText");
            // This list does need an upgrade, and BIDS is dropped from it, leaving RS and FullText
            // in their order.
            Assert.True(SQLExprHelper.CheckIfUpgradeInstallationNeeded(features));
            SQLExprHelper.CheckSQLInstallFeatures(features);
            Assert.Equal(new List<SQLFeature> { SQLFeature.RS, SQLFeature.FullText }, features.Values);

            Registry.LocalMachine.CreateSubKey(sql + @"VALRARIA\MSSQLServer\CurrentVersion").SetValue("CurrentVersion", "10.0.1600.22");
            // Lowering the engine to 10.0.1600.22 makes SQLEngine alone need an upgrade.
            Assert.True(SQLExprHelper.CheckIfUpgradeInstallationNeeded((SQLPara_Feature)SQLPara.GetParameter("/FEATURES=SQLEngine")));
            // Removes the whole Microsoft SQL Server key that this test created, so later tests in
            // the same process start without it.
            Registry.LocalMachine.DeleteSubKeyTree(sql.TrimEnd('\\'));
        }
    }
}
