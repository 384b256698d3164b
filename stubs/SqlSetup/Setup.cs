// Stand-in for the SQL Server 2008 R2 Express package (SQLEXPR_x64_ENU.exe) and the setup.exe it extracts.
// As the package ("/x:<folder> [/q]") it puts a copy of itself into the folder as setup.exe. As setup it
// records its arguments in setup.log, then carries out /ACTION=Install (the /FEATURES given) or
// /ACTION=Upgrade (what is installed) on the stand-in host: services in services.txt, report server
// instances in reportserver.ini (see HostFiles.cs) and the keys SQL Server setup writes to the registry.
// Exit code: 0 done, 87 (invalid parameter) for missing or unknown arguments.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Microsoft.Win32;

namespace SetupHelper
{
    internal static class Setup
    {
        private const string Version = "10.50.1600.1";
        private const string SqlKey = @"SOFTWARE\Microsoft\Microsoft SQL Server\";
        private const int InvalidParameter = 87;

        private static int Main(string[] args)
        {
            Dictionary<string, string> options = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string arg in args)
            {
                if (arg.StartsWith("/x:", StringComparison.OrdinalIgnoreCase))
                {
                    string folder = arg.Substring(3).Trim('"');
                    Directory.CreateDirectory(folder);
                    // The real package extracts its installation media into the folder; this stub
                    // copies only its own executable there as setup.exe, so the later run of
                    // setup.exe comes back to this same Main.
                    File.Copy(Assembly.GetExecutingAssembly().Location, Path.Combine(folder, "setup.exe"), true);
                    return 0;
                }
                int eq = arg.IndexOf('=');
                // Any parameter is kept here without a check, so unknown ones are silently
                // ignored; SQL Server setup rejects a parameter it does not recognize.
                options[(eq > 0 ? arg.Substring(0, eq) : arg).TrimStart('/')] = eq > 0 ? arg.Substring(eq + 1).Trim('"') : "";
            }
            File.AppendAllText(HostFiles.PathOf("setup.log"), string.Join(" ", args) + System.Environment.NewLine);

            string action, features, instance, id;
            options.TryGetValue("ACTION", out action);
            if (!options.TryGetValue("INSTANCENAME", out instance))
            {
                instance = "MSSQLSERVER";
            }
            if (!options.TryGetValue("INSTANCEID", out id))
            {
                id = instance;
            }
            // The stub demands the license switch on every run; SQL Server setup requires it only
            // for quiet runs (/Q or /QS).
            if (!options.ContainsKey("IACCEPTSQLSERVERLICENSETERMS"))
            {
                Console.Error.WriteLine("The /IACCEPTSQLSERVERLICENSETERMS command line parameter is missing.");
                return InvalidParameter;
            }
            if (string.Compare(action, "Upgrade", true) == 0)
            {
                // Upgrade here only rewrites the version values of keys that already exist; no
                // files or services change, unlike a real upgrade.
                foreach (string key in new[] { id + @"\MSSQLServer\CurrentVersion", @"100\Tools\Setup\SQL_SSMS_Adv", @"100\BIDS\Setup", @"MSRS10_50." + id + @"\Setup" })
                {
                    using (RegistryKey installed = Registry.LocalMachine.OpenSubKey(SqlKey + key, true))
                    {
                        if (installed != null)
                        {
                            installed.SetValue(key.EndsWith("CurrentVersion") ? "CurrentVersion" : "Version", Version);
                        }
                    }
                }
                return 0;
            }
            if (string.Compare(action, "Install", true) != 0 || !options.TryGetValue("FEATURES", out features) || features == "")
            {
                Console.Error.WriteLine("/ACTION=Install and /FEATURES are required.");
                return InvalidParameter;
            }
            string suffix = instance == "MSSQLSERVER" ? "" : "$" + instance;
            foreach (string feature in features.Split(','))
            {
                switch (feature.Trim().ToUpperInvariant())
                {
                    case "SQLENGINE":
                        SetService("MSSQL" + suffix, options, "SQLSVCSTARTUPTYPE");
                        SetValue(@"Instance Names\SQL", instance, "MSSQL10_50." + id);
                        SetValue(id + @"\MSSQLServer\CurrentVersion", "CurrentVersion", Version);
                        break;
                    case "FULLTEXT":
                        SetService("MSSQLFDLauncher" + suffix, options, null);
                        break;
                    case "AS":
                        SetService("MSOLAP" + suffix, options, null);
                        break;
                    case "RS":
                        SetService("ReportServer" + suffix, options, "RSSVCSTARTUPTYPE");
                        string folder = Path.Combine(HostFiles.Dir, "MSRS10_50." + id, "Reporting Services");
                        Directory.CreateDirectory(Path.Combine(folder, "ReportServer"));
                        Directory.CreateDirectory(Path.Combine(folder, "ReportManager"));
                        SetValue(@"Instance Names\RS", instance, "MSRS10_50." + id);
                        SetValue(@"MSRS10_50." + id + @"\Setup", "Version", Version);
                        SetValue(@"MSRS10_50." + id + @"\Setup", "SQLPath", folder);
                        HostFiles.Write("reportserver.ini", instance, "Version", Version);
                        HostFiles.Write("reportserver.ini", instance, "InstallationID", Guid.NewGuid().ToString("B"));
                        string mode;
                        if (features.ToUpperInvariant().Contains("SQLENGINE") && !(options.TryGetValue("RSINSTALLMODE", out mode) && string.Compare(mode, "FilesOnlyMode", true) == 0))
                        {
                            // the default native mode: setup configures the report server's URLs
                            HostFiles.Write("reportserver.ini", instance, "ReportServerWebService.VirtualDirectory", "ReportServer_" + instance);
                            HostFiles.Write("reportserver.ini", instance, "ReportServerWebService.URL", "http://+:80");
                            HostFiles.Write("reportserver.ini", instance, "ReportManager.VirtualDirectory", "Reports_" + instance);
                            HostFiles.Write("reportserver.ini", instance, "ReportManager.URL", "http://+:80");
                        }
                        break;
                    case "SSMS":
                        SetValue(@"100\Tools\Setup\SQL_SSMS_Adv", "Version", Version);
                        break;
                    case "BIDS":
                        SetValue(@"100\BIDS\Setup", "Version", Version);
                        break;
                    default:
                        Console.Error.WriteLine("The feature " + feature + " is not known.");
                        return InvalidParameter;
                }
            }
            return 0;
        }

        /// <summary>A service starts at once unless its startup type says otherwise.</summary>
        private static void SetService(string name, Dictionary<string, string> options, string startupOption)
        {
            string startup;
            bool running = startupOption == null || !options.TryGetValue(startupOption, out startup) || string.Compare(startup, "Automatic", true) == 0;
            HostFiles.Write("services.txt", "", name, running ? "Running" : "Stopped");
        }

        private static void SetValue(string key, string name, string value)
        {
            using (RegistryKey k = Registry.LocalMachine.CreateSubKey(SqlKey + key))
            {
                k.SetValue(name, value);
            }
        }
    }
}
