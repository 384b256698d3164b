// Stand-in for the report server's WMI provider as System.Management reaches it (Mono's System.Management
// throws NotImplementedException): the namespace \\<machine>\root\Microsoft\SqlServer\ReportServer\
// RS_<instance>\v<major> with its class MSReportServer_Instance (GetReportServerUrls) and the namespace
// below it, ...\Admin, with MSReportServer_ConfigurationSetting (database scripts and connection, URLs,
// service state). The report
// server instances and their settings are the [instance] sections of reportserver.ini (see HostFiles.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Management;
using System.Text.RegularExpressions;

namespace SetupHelper
{
    public class ConnectionOptions
    {
        public AuthenticationLevel Authentication { get; set; }
    }

    public class ObjectGetOptions
    {
    }

    public class ManagementPath
    {
        public ManagementPath(string path)
        {
            Path = path;
        }

        public string Path { get; private set; }
    }

    public class ManagementScope
    {
        internal const string File = "reportserver.ini";

        public ManagementScope(string path)
            : this(path, new ConnectionOptions())
        {
        }

        public ManagementScope(string path, ConnectionOptions options)
        {
            Path = path;
            Options = options;
        }

        public string Path { get; private set; }

        public ConnectionOptions Options { get; private set; }

        /// <summary>The report server instance of this namespace, once connected.</summary>
        internal string Instance { get; private set; }

        /// <summary>True for the namespace ...\Admin, which holds MSReportServer_ConfigurationSetting.</summary>
        internal bool IsAdmin { get; private set; }

        /// <summary>
        /// Only the local machine can be reached. The namespace must name an instance in
        /// reportserver.ini whose Version has the same major number, so RS_X\v10 matches section X
        /// with Version 10.50.1600.1. Failures throw InvalidOperationException, where
        /// System.Management throws ManagementException or COMException.
        /// </summary>
        public void Connect()
        {
            Match m = Regex.Match(Path, @"^\\\\([^\\]+)\\root\\Microsoft\\SqlServer\\ReportServer\\RS_([^\\]+)\\v(\d+)(\\Admin)?$", RegexOptions.IgnoreCase);
            if (!m.Success)
            {
                throw new InvalidOperationException("Invalid namespace " + Path);
            }
            string machine = m.Groups[1].Value;
            if (machine != "." && string.Compare(machine, "localhost", true) != 0 && string.Compare(machine, System.Environment.MachineName, true) != 0)
            {
                throw new InvalidOperationException("The RPC server is unavailable: " + machine);
            }
            foreach (string instance in HostFiles.Sections(File))
            {
                string version;
                if (string.Compare(instance, m.Groups[2].Value, true) == 0 &&
                    HostFiles.Read(File, instance).TryGetValue("Version", out version) && version.Split('.')[0] == m.Groups[3].Value)
                {
                    Instance = instance;
                    IsAdmin = m.Groups[4].Success;
                    return;
                }
            }
            throw new InvalidOperationException("Invalid namespace " + Path);
        }
    }

    public class ManagementBaseObject
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        internal ManagementBaseObject(params string[] names)
        {
            foreach (string name in names)
            {
                values[name] = null;
            }
        }

        public object this[string name]
        {
            get { return GetPropertyValue(name); }
            set
            {
                GetPropertyValue(name);
                values[name] = value;
            }
        }

        public PropertyDataCollection Properties
        {
            get { return new PropertyDataCollection(this); }
        }

        /// <summary>
        /// An unknown property throws InvalidOperationException here, while System.Management
        /// throws ManagementException with the code NotFound.
        /// </summary>
        public object GetPropertyValue(string name)
        {
            object value;
            if (!values.TryGetValue(name, out value))
            {
                throw new InvalidOperationException("Not found: " + name);
            }
            return value;
        }
    }

    public class PropertyDataCollection
    {
        private readonly ManagementBaseObject owner;

        internal PropertyDataCollection(ManagementBaseObject owner)
        {
            this.owner = owner;
        }

        public PropertyData this[string name]
        {
            get { return new PropertyData(owner.GetPropertyValue(name)); }
        }
    }

    public class PropertyData
    {
        internal PropertyData(object value)
        {
            Value = value;
        }

        public object Value { get; private set; }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> items;

        internal ManagementObjectCollection(List<ManagementObject> items)
        {
            this.items = items;
        }

        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    public class ManagementClass
    {
        internal const string InstanceClass = "MSReportServer_Instance";
        internal const string SettingClass = "MSReportServer_ConfigurationSetting";

        /// <summary>The in-parameters of each method, by class.</summary>
        internal static readonly Dictionary<string, string[]> Methods = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase)
        {
            { InstanceClass + ".GetReportServerUrls", new string[0] },
            { SettingClass + ".GenerateDatabaseCreationScript", new[] { "DatabaseName", "Lcid", "IsSharePointMode" } },
            { SettingClass + ".GenerateDatabaseRightsScript", new[] { "UserName", "DatabaseName", "IsRemote", "IsWindowsUser" } },
            { SettingClass + ".SetDatabaseConnection", new[] { "Server", "DatabaseName", "CredentialsType", "UserName", "Password" } },
            { SettingClass + ".InitializeReportServer", new[] { "InstallationID" } },
            { SettingClass + ".RemoveURL", new[] { "Application", "URLString", "Lcid" } },
            { SettingClass + ".SetVirtualDirectory", new[] { "Application", "VirtualDirectory", "Lcid" } },
            { SettingClass + ".ReserveURL", new[] { "Application", "URLString", "Lcid" } },
            { SettingClass + ".SetServiceState", new[] { "EnableWindowsService", "EnableWebService", "EnableReportManager" } },
        };

        private readonly string className;

        public ManagementClass(ManagementScope scope, ManagementPath path, ObjectGetOptions options)
        {
            Scope = scope;
            className = path.Path;
        }

        /// <summary>path is "&lt;namespace&gt;:&lt;class&gt;".</summary>
        public ManagementClass(string path)
        {
            Scope = new ManagementScope(path.Substring(0, path.LastIndexOf(':')));
            className = path.Substring(path.LastIndexOf(':') + 1);
        }

        public ManagementScope Scope { get; set; }

        /// <summary>
        /// Only one class exists per namespace: MSReportServer_ConfigurationSetting under Admin and
        /// MSReportServer_Instance otherwise. Any other class throws InvalidOperationException,
        /// where System.Management throws ManagementException.
        /// </summary>
        public void Get()
        {
            if (Scope.Instance == null)
            {
                Scope.Connect();
            }
            if (string.Compare(className, Scope.IsAdmin ? SettingClass : InstanceClass, true) != 0)
            {
                throw new InvalidOperationException("Not found: class " + className);
            }
        }

        public ManagementObjectCollection GetInstances()
        {
            Get();
            // Always gives exactly one object, for the instance the scope connected to, filled
            // from reportserver.ini instead of being enumerated from a provider.
            return new ManagementObjectCollection(new List<ManagementObject> { new ManagementObject(className, Scope.Instance) });
        }

        public ManagementBaseObject GetMethodParameters(string methodName)
        {
            string[] names;
            if (!Methods.TryGetValue(className + "." + methodName, out names))
            {
                throw new InvalidOperationException("Method not found: " + methodName);
            }
            return new ManagementBaseObject(names);
        }
    }

    public class ManagementObject : ManagementBaseObject
    {
        private const string File = ManagementScope.File;
        private readonly string className;
        private readonly string instance;

        internal ManagementObject(string className, string instance)
            : base("InstanceName", "InstallationID")
        {
            this.className = className;
            this.instance = instance;
            this["InstanceName"] = instance;
            string id;
            HostFiles.Read(File, instance).TryGetValue("InstallationID", out id);
            this["InstallationID"] = id;
        }

        /// <summary>
        /// Does nothing, unlike System.Management, which reloads the object's properties. Here they
        /// are set once, in the constructor.
        /// </summary>
        public void Get()
        {
        }

        /// <summary>
        /// The options argument is ignored, unlike System.Management, which applies the timeout of
        /// the InvokeMethodOptions passed in.
        /// </summary>
        public ManagementBaseObject InvokeMethod(string methodName, ManagementBaseObject inParams, object options)
        {
            if (!ManagementClass.Methods.ContainsKey(className + "." + methodName))
            {
                throw new InvalidOperationException("Method not found: " + methodName);
            }
            ManagementBaseObject result = new ManagementBaseObject("HRESULT", "Error", "script", "ApplicationName", "URLs");
            Dictionary<string, string> settings = HostFiles.Read(File, instance);
            string error = null;
            switch (methodName.ToLowerInvariant())
            {
                case "getreportserverurls":
                    List<string> applications = new List<string>(), urls = new List<string>();
                    foreach (string application in new[] { "ReportServerWebService", "ReportManager" })
                    {
                        string url, vdir;
                        if (settings.TryGetValue(application + ".URL", out url) && settings.TryGetValue(application + ".VirtualDirectory", out vdir) && url != "" && vdir != "")
                        {
                            applications.Add(application);
                            urls.Add(Regex.Replace(url, @"//[+*]", "//" + System.Environment.MachineName) + "/" + vdir);
                        }
                    }
                    result["ApplicationName"] = applications.ToArray();
                    result["URLs"] = urls.ToArray();
                    break;
                case "generatedatabasecreationscript":
                    result["script"] = string.Format("CREATE DATABASE [{0}]\nGO\nCREATE DATABASE [{0}TempDB]\nGO\n", inParams["DatabaseName"]);
                    break;
                case "generatedatabaserightsscript":
                    result["script"] = string.Format("USE [{0}]\nGO\nCREATE USER [{1}] FOR LOGIN [{1}]\nGO\nEXEC sp_addrolemember 'RSExecRole', '{1}'\nGO\n", inParams["DatabaseName"], inParams["UserName"]);
                    break;
                case "setdatabaseconnection":
                    // UserName and Password are not stored, unlike the report server's provider,
                    // which keeps them for its database connection.
                    HostFiles.Write(File, instance, "DatabaseServerName", Convert.ToString(inParams["Server"]));
                    HostFiles.Write(File, instance, "DatabaseName", Convert.ToString(inParams["DatabaseName"]));
                    HostFiles.Write(File, instance, "DatabaseCredentialsType", Convert.ToString(inParams["CredentialsType"]));
                    break;
                case "initializereportserver":
                    if (Convert.ToString(inParams["InstallationID"]) != Convert.ToString(this["InstallationID"]) || !settings.ContainsKey("DatabaseName"))
                    {
                        error = "The report server cannot be initialized.";
                    }
                    break;
                case "setservicestate":
                    HostFiles.Write(File, instance, "ServiceState", string.Format("{0},{1},{2}", inParams["EnableWindowsService"], inParams["EnableWebService"], inParams["EnableReportManager"]));
                    break;
                default:
                    string app = Convert.ToString(inParams["Application"]);
                    if (app != "ReportServerWebService" && app != "ReportManager")
                    {
                        error = "Unknown application " + app;
                    }
                    else if (string.Compare(methodName, "SetVirtualDirectory", true) == 0)
                    {
                        HostFiles.Write(File, instance, app + ".VirtualDirectory", Convert.ToString(inParams["VirtualDirectory"]));
                    }
                    else if (string.Compare(methodName, "ReserveURL", true) == 0)
                    {
                        HostFiles.Write(File, instance, app + ".URL", Convert.ToString(inParams["URLString"]));
                    }
                    else if (settings.ContainsKey(app + ".URL") && settings[app + ".URL"] == Convert.ToString(inParams["URLString"]))
                    {
                        HostFiles.Write(File, instance, app + ".URL", "");
                    }
                    else
                    {
                        error = "The URL has not been reserved.";
                    }
                    break;
            }
            result["HRESULT"] = error == null ? 0 : -2147220980;
            result["Error"] = error;
            return result;
        }
    }
}
