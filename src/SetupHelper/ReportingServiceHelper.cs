/*
 * Sets up a local Reporting Services instance during setup and plugs a custom forms authentication
 * extension into it. Configuration goes through the report server's WMI provider: GetServerClass
 * connects to the admin namespace for the fixed SqlInstanceName, and GetRsInstance picks the
 * matching configuration object. ConfigureReportingServices hands both to helpers that take method
 * parameters from the class, invoke the method on the instance and check the HRESULT out value
 * with VerifyHRESULT; generated SQL is run through ExecDatabaseScript. The install routine in the
 * SetOption region edits five XML configuration files under the install path read from the
 * registry, copies each file into a version-named backup folder before saving it, and restarts the
 * Windows service; the uninstall routine copies those backups back. No mutable state is shared,
 * because every name is computed at call time from constants, the machine name and the arguments.
 */
using System;
using System.Diagnostics;
using System.Data.SqlClient;
using System.IO;
using System.Management;
using System.Security.Principal;
using System.ServiceProcess;
using System.Xml;

using Microsoft.Win32;

using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;

namespace SetupHelper
{
    /// <summary>
    /// Every member is static and every field is a constant. Instance-specific names are rebuilt
    /// from SqlInstanceName and Environment.MachineName on each access, so nothing needs
    /// initialising and calls can come in any order.
    /// </summary>
    public class ReportingServiceHelper
    {
        public const string Para_SSRS_Url = "ReportingServicesURL";
        public const string Para_SSRS_Enabled = "ReportingServicesEnabled";
        public const string Para_SSRS_Folder = "ReportingServicesFolder";

        /// <summary>
        /// GetServerClass formats this with the machine name and SqlInstanceName, which gives a
        /// full \\machine\root\... path. The provider version is fixed at v10 here, whereas
        /// GetReportServerUrls reads the major version from the registry and builds its path from
        /// wmiNamespace_Base.
        /// </summary>
        public const string Fmt_WmiNamespace = @"\\{0}\root\Microsoft\SqlServer\ReportServer\RS_{1}\v10\Admin";
        /// <summary>
        /// This is the same namespace as Fmt_WmiNamespace with the class name after the colon, so
        /// one formatted string gives ManagementClass both the namespace and the class to bind.
        /// </summary>
        public const string Fmt_WmiRSClass = @"\\{0}\root\Microsoft\SqlServer\ReportServer\RS_{1}\v10\admin:MSReportServer_ConfigurationSetting";

        /// <summary>
        /// The two placeholders are the machine and the instance. Integrated Security logs in as
        /// the Windows identity of the running process, so no user name or password is ever put
        /// into the string.
        /// </summary>
        public const string Fmt_ConnectionString = @"Persist Security Info=False;Integrated Security=true;server={0}\{1}";

        /// <summary>
        /// These are application names in the form the provider uses for its URL methods.
        /// GetReportServerUrls compares them to the returned ApplicationName array without regard
        /// to case, and SetReportServiceUrl passes them unchanged as the Application argument.
        /// </summary>
        public const string App_RsWebService = "ReportServerWebService";
        public const string App_RsReportManager = "ReportManager";

        /// <summary>
        /// Two gaps are left open. The major version is appended after the final v, and {0} is
        /// later filled with the instance name. For example, version "10.50.1600.1" and instance X
        /// give \root\Microsoft\SqlServer\ReportServer\RS_X\v10.
        /// </summary>
        private const string wmiNamespace_Base = @"\root\Microsoft\SqlServer\ReportServer\RS_{0}\v";

        /// <summary>
        /// The connection string, database name, database server, virtual directory names and the
        /// WMI lookup in GetRsInstance all derive from this one constant, so changing it moves all
        /// of them together.
        /// </summary>
        private const string SqlInstanceName = "VALRARIA";

        public static string ConnectionString
        {
            // The connection uses Windows integrated security against the local named instance,
            // for example "server=HOST\VALRARIA".
            get { return string.Format(Fmt_ConnectionString, Environment.MachineName, SqlInstanceName); }
        }

        /// <summary>
        /// This is the single source of the database name passed to the creation script, the
        /// connection call and the rights script. Because all three read it from here, they cannot
        /// disagree about which database they mean.
        /// </summary>
        public static string ReportServerDatabaseName
        {
            get { return string.Format("ReportServer${0}", SqlInstanceName); }
        }

        /// <summary>
        /// This is the same server\instance target that ConnectionString uses. It is passed to the
        /// provider's SetDatabaseConnection, so the report server connects to the instance on which
        /// ExecDatabaseScript created the database.
        /// </summary>
        public static string DatabaseServer
        {
            get { return string.Format(@"{0}\{1}", Environment.MachineName, SqlInstanceName); }
        }

        /// <summary>
        /// This is a virtual directory name, not a full URL. SetReportServiceUrl passes it as
        /// VirtualDirectory, and with the port-80 reservation Report Manager then answers under
        /// /Reports_ followed by the instance name.
        /// </summary>
        public static string RsReportManagerURL
        {
            get { return string.Format("Reports_{0}", SqlInstanceName); }
        }

        /// <summary>
        /// This is the virtual directory of the report server web service, used in the same way as
        /// RsReportManagerURL. It becomes the path segment in front of the SOAP endpoint that
        /// GetServiceUrl appends.
        /// </summary>
        public static string RsWebServiceURL
        {
            get { return string.Format("ReportServer_{0}", SqlInstanceName); }
        }

        /// <summary>
        /// Gets the SQL Reporting web service url based on the given reporting services url.
        /// </summary>
        public static string GetServiceUrl(string reportingServiceUrl)
        {
            return string.Format("{0}/ReportService2010.asmx", reportingServiceUrl);
        }

        /// <summary>
        /// Checks whether the Maximizer WebService is available in URL
        /// </summary>
        /// <returns>true: Maximizer web service is available; false: Maximizer web service is not available on URL</returns>
        public static bool ValidateMaxWebServiceURL(string maxWebUrl)
        {
            // The check makes a real call to the service rather than just parsing the URL. Any
            // exception from building the proxy or from the request counts as unavailable; it is
            // logged and not rethrown, so callers see only the bool.
            try
            {
                Maximizer.ReportingServices.Extension.AuthenticationService authSVC =
                    new Maximizer.ReportingServices.Extension.AuthenticationService(maxWebUrl + "/Services/AuthenticationService.asmx");
                // The proxy sends the current process's Windows credentials, so the answer depends
                // on the account the setup runs under.
                authSVC.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                // The returned address books are discarded. Only the absence of an exception
                // decides the result.
                authSVC.GetAddressBooks();
            }
            catch (Exception ex)
            {
                Log.LogEntry(ex);
                return false; // error occurred
            }

            return true; // OK
        }

        /// <summary>
        /// Gets the Reporting Service server URLs by given machine name and instance name.
        /// </summary>
        /// <param name="machineName">The server that hosts the Reporting Service.</param>
        /// <param name="instanceName">The Reporting Service instance name.</param>
        /// <param name="webServiceUrl">Web service URL.</param>
        /// <param name="reportManagerUrl">Report Manager URL.</param>
        public static void GetReportServerUrls(string machineName, string instanceName, out string webServiceUrl, out string reportManagerUrl)
        {
            // The RS instance-names key maps the instance name to an instance ID, and that ID
            // names the per-instance Setup key read next. These reads happen before the try block,
            // so their exceptions reach the caller without the wrapping applied below.
            RegistryKey localKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\RS");
            string instanceId = localKey.GetValue(instanceName).ToString();
            localKey.Close();

            localKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Microsoft SQL Server\" + instanceId + @"\Setup");
            // Version is a dotted string, and only its first component is used to pick the
            // provider namespace version.
            string currentVersion = localKey.GetValue("Version").ToString();
            localKey.Close();

            // Get current version major number, 10 for SQL2008r2 and 11 for SQL2012
            string szWMI_NS = wmiNamespace_Base + currentVersion.Split(new char[] { '.' }, StringSplitOptions.RemoveEmptyEntries)[0];

            // Both outs start empty. If no instance matches, or the matching instance lists only
            // one of the two applications, the missing URL comes back as an empty string and not
            // as null.
            webServiceUrl = reportManagerUrl = string.Empty;

            // MSReportServer_Instance class is located in the root namespace specified by the param szWMI_NS at remote machine
            // please refer to the Reporting Service WMI provider documentation for details
            string szNameSpace = @"\\" + machineName + string.Format(szWMI_NS, instanceName);

            ManagementScope ms = null;

            ConnectionOptions conn = new ConnectionOptions();
            // PacketPrivacy asks WMI to sign and encrypt every packet, which matters because the
            // scope may point at another machine named by machineName.
            conn.Authentication = AuthenticationLevel.PacketPrivacy;

            try
            {
                // szNameSpace has the form \\machine\root\...\RS_instance\vN, so the scope targets
                // that machine directly. Connect is explicit so that a missing namespace fails
                // here, inside the try.
                ms = new ManagementScope(szNameSpace, conn);
                ms.Connect();

                ManagementPath mp = new ManagementPath("MSReportServer_Instance");
                ObjectGetOptions options = new ObjectGetOptions();

                ManagementClass wmiRS = new ManagementClass(ms, mp, options);
                // Get binds the class definition. A namespace without this class raises an
                // exception, which the catch below wraps.
                wmiRS.Get(); // MSReportServer_Instance

                if (wmiRS == null)
                    throw new Exception(string.Format(System.Globalization.CultureInfo.InvariantCulture, "No WMI class found."));

                //Declare a collection object that will contain the MSReportServer_Instance class instance returned after the enumeration. 
                ManagementObjectCollection moReturnCollection = wmiRS.GetInstances();
                // The loop walks every report server instance registered in the namespace and
                // stops at the first whose InstanceName equals instanceName. The comparison here
                // is case-sensitive, unlike the one in GetRsInstance.
                foreach (ManagementObject o in moReturnCollection)
                {
                    o.Get(); // MSReportServer_Instance
                    // return the instances for the Reporting Service instance name
                    string instance_Name = o.GetPropertyValue("InstanceName").ToString();
                    if (instance_Name == instanceName)
                    {
                        ManagementBaseObject inParams = null, outParams;
                        // GetReportServerUrls takes no inputs, hence the null in-parameters. Its
                        // out object carries two parallel arrays whose entries correspond by
                        // index.
                        outParams = o.InvokeMethod("GetReportServerUrls", inParams, null);
                        // get the URL
                        string[] application = (string[])outParams["ApplicationName"];
                        // ApplicationName[i] and URLs[i] describe the same reservation. When an
                        // application appears more than once, each match overwrites the out value,
                        // so the last entry wins.
                        string[] urls = (string[])outParams["URLs"];

                        // For example, applications {ReportServerWebService, ReportManager} with
                        // urls {u1, u2} set webServiceUrl to u1 and reportManagerUrl to u2. Any
                        // other application name is skipped.
                        for (int i = 0; i < application.Length; i++)
                        {
                            if (string.Compare(application[i], App_RsWebService, true) == 0)
                            {
                                webServiceUrl = urls[i];
                            }
                            else if (string.Compare(application[i], App_RsReportManager, true) == 0)
                            {
                                reportManagerUrl = urls[i];
                            }
                        }

                        // Only the first instance with a matching name is read; any later ones are
                        // ignored.
                        break; // GetInstances loop
                    }
                }
            }
            catch (Exception exc)
            {
                // Every failure inside the try is rethrown as a plain Exception. Its message
                // appends the original message, and its InnerException keeps the original
                // exception and its stack.
                throw new Exception(string.Format(System.Globalization.CultureInfo.InvariantCulture,
                    "An error occurred while attempting to get the ReportServer Url. " + exc.Message), exc);
            }
        }

        /// <summary>
        /// Configures the report server database, access rights and urls.
        /// </summary>
        public static bool ConfigureReportingServices()
        {
            // The steps run in a fixed order, and a failing step does not stop the later ones.
            // result only records whether any step reported failure, so a single false can hide
            // several failed steps.
            bool result = true;
            // GetServerClass returns null when it fails, and GetRsInstance returns null for a null
            // class or when nothing matches, so either value can be null here.
            ManagementClass serverClass = GetServerClass();
            ManagementObject rsInstance = GetRsInstance(serverClass);

            // A null class or instance only marks the result as failed, and the steps below still
            // run. SetReportingServicesState returns early on null, and the other helpers end in
            // their catch blocks and return false.
            if (serverClass == null || rsInstance == null)
            {
                result = false;
            }

            // Disable all of the Reporting Services while configuring
            SetReportingServicesState(serverClass, rsInstance, false);
            // The database is created first, then the report server is pointed at it, and then the
            // service account is granted rights on it. The rights script targets the database that
            // the creation script makes, so this order must hold.
            if (!CreateReportServerDatabase(serverClass, rsInstance))
            {
                result = false;
            }
            if (!SetDatabaseConnection(serverClass, rsInstance))
            {
                result = false;
            }
            if (!GrantDatabaseAccessRights(serverClass, rsInstance))
            {
                result = false;
            }
            // The services are re-enabled before the URL steps. The outcome of SetServiceState is
            // only logged and never reaches result.
            SetReportingServicesState(serverClass, rsInstance, true);
            if (!SetReportServiceUrl(serverClass, rsInstance, App_RsWebService, RsWebServiceURL))
            {
                result = false;
            }
            if (!SetReportServiceUrl(serverClass, rsInstance, App_RsReportManager, RsReportManagerURL))
            {
                result = false;
            }

            return result;
        }

        #region Private functions

        /// <summary>
        /// Connects to the fixed v10 admin namespace on this machine and binds the
        /// configuration-setting class. Any failure is logged and turned into null, which
        /// ConfigureReportingServices reports as a failed configuration.
        /// </summary>
        public static ManagementClass GetServerClass()
        {
            try
            {
                ManagementClass serverClass = null;

                ManagementScope s = new ManagementScope(string.Format(System.Globalization.CultureInfo.InvariantCulture, Fmt_WmiNamespace, Environment.MachineName, SqlInstanceName));
                // An explicit Connect makes a missing namespace or an access failure surface here,
                // inside the try, rather than on the first later WMI call.
                s.Connect();

                serverClass = new ManagementClass(string.Format(System.Globalization.CultureInfo.InvariantCulture, Fmt_WmiRSClass, Environment.MachineName, SqlInstanceName));
                // Assigning the connected scope means that Get, and later GetInstances and
                // GetMethodParameters, all use this connection.
                serverClass.Scope = s;
                serverClass.Get();

                return serverClass;
            }
            catch (Exception ex)
            {
                Log.LogEntry(ex);
                return null;
            }
        }

        /// <summary>
        /// Returns the first configuration object whose InstanceName equals SqlInstanceName,
        /// ignoring case. It returns null when the class is null, when nothing matches, or when
        /// enumeration throws; in the last case the exception is logged.
        /// </summary>
        public static ManagementObject GetRsInstance(ManagementClass serverClass)
        {
            ManagementObject rsInst = null;

            if (serverClass != null)
            {
                try
                {
                    ManagementObjectCollection servers = serverClass.GetInstances();
                    foreach (ManagementObject server in servers)
                    {
                        if (string.Compare(server.Properties["InstanceName"].Value.ToString(), SqlInstanceName, true) == 0)
                        {
                            rsInst = server;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }
            }

            return rsInst;
        }

        /// <summary>
        /// Runs one whole SQL script over a new connection and reports the outcome as a bool. A
        /// null or empty script returns true without connecting, so callers cannot tell "nothing to
        /// run" from success.
        /// </summary>
        private static bool ExecDatabaseScript(string sqlScript)
        {
            bool result = true;

            if (!string.IsNullOrEmpty(sqlScript))
            {
                SqlConnection sqlCon = null;
                try
                {
                    sqlCon = new SqlConnection(ConnectionString);
                    sqlCon.Open();

                    // Connecting to database
                    Server server = new Server(new ServerConnection(sqlCon));
                    // SMO's ExecuteNonQuery splits the text into batches at GO separators, so a
                    // multi-batch script generated by the provider runs in a single call.
                    server.ConnectionContext.ExecuteNonQuery(sqlScript);
                }
                catch (SqlException ex)
                {
                    // SQL errors and all other exceptions are handled alike: they are logged and
                    // the result becomes false.
                    Log.LogEntry(ex);
                    result = false;
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                    result = false;
                }
                finally
                {
                    // The connection is closed on every path, including when Open itself failed
                    // after the object was created.
                    if (sqlCon != null)
                        sqlCon.Close();
                }
            }
            return result;
        }

        /// <summary>
        /// Converts the provider's HRESULT out value to text and treats exactly "0" as success. Any
        /// other value is logged together with the operation name and returns false; a null value
        /// converts to an empty string and so also counts as failure.
        /// </summary>
        private static bool VerifyHRESULT(string operation, object result, string errorMessage)
        {
            string HResult = System.Convert.ToString(result);

            if (HResult == "0")
            {
                // Success!
                return true;
            }

            // Callers pass the provider's Error out string when the method returns one, and null
            // otherwise. A null gets the shorter log line that shows only the HRESULT.
            if (errorMessage == null)
            {
                Log.LogEntry(string.Format("Error in '{0}', HRESULT({1}).", operation, result));
            }
            else
            {
                Log.LogEntry(string.Format("Error in '{0}', HRESULT({1}), Error: {2}.", operation, result, errorMessage));
            }

            return false;
        }

        /// <summary>
        /// The provider only generates the creation script; this process creates the database by
        /// running that script through ExecDatabaseScript as its own Windows identity. Parameters
        /// come from the class, while the call goes to the instance object.
        /// </summary>
        public static bool CreateReportServerDatabase(ManagementClass serverClass, ManagementObject rsInst)
        {
            bool result = true;

            try
            {
                ManagementBaseObject databaseInfo = null;
                ManagementBaseObject databaseResult = null;

                // database creation script
                databaseInfo = serverClass.GetMethodParameters("GenerateDatabaseCreationScript");
                // The database name is "ReportServer$VALRARIA". SetDatabaseConnection and
                // GrantDatabaseAccessRights must use the same name.
                databaseInfo["Databasename"] = ReportServerDatabaseName;

                // The Lcid selects the language for the generated script, and IsSharePointMode
                // false asks for a native-mode report server database.
                databaseInfo["Lcid"] = 1033;
                databaseInfo["IsSharePointMode"] = false;


                // generate the script
                databaseResult = rsInst.InvokeMethod("GenerateDatabaseCreationScript", databaseInfo, null);

                string script;

                // Only a zero HRESULT leads to running the script. Otherwise the method returns
                // false without touching SQL Server.
                if (VerifyHRESULT("GenerateDatabaseCreationScriptt", databaseResult["HRESULT"], null))
                {
                    script = databaseResult["script"].ToString();
                    // result now holds the outcome of running the script, so the success line is
                    // logged only when both generation and execution succeeded.
                    result = ExecDatabaseScript(script);
                }
                else
                {
                    result = false;
                }

                if (result)
                {
                    Log.LogEntry("Succeeded in CreateReportServerDatabase(...)", EventLogEntryType.Information);
                }
            }
            catch (Exception exc)
            {
                // Any exception, including one caused by a null serverClass or rsInst, ends here
                // and yields false.
                result = false;
                Log.LogEntry(exc);
            }

            return result;
        }

        /// <summary>
        /// Tells the report server which instance and database to use. It reads DatabaseServer and
        /// ReportServerDatabaseName, the same values CreateReportServerDatabase used, so the server
        /// is pointed at the database that step created.
        /// </summary>
        public static bool SetDatabaseConnection(ManagementClass serverClass, ManagementObject rsInst)
        {
            bool result = true;

            try
            {
                ManagementBaseObject dconnInfo = null;
                ManagementBaseObject dconnResult = null;
                dconnInfo = serverClass.GetMethodParameters("SetDatabaseConnection");
                dconnInfo["Server"] = DatabaseServer;

                dconnInfo["DatabaseName"] = ReportServerDatabaseName;
                dconnInfo["CredentialsType"] = 2; // Service Account. DO NOT CHANGE.
                // With service-account credentials the provider gets empty strings for the user
                // name and password rather than omitted values.
                dconnInfo["UserName"] = "";
                dconnInfo["Password"] = "";
                dconnResult = rsInst.InvokeMethod("SetDatabaseConnection", dconnInfo, null);
                // No Error string is passed here, so a failure is logged with its HRESULT only.
                result = VerifyHRESULT("SetDatabaseConnection", dconnResult["HRESULT"], null);

                if (result)
                {
                    Log.LogEntry("Succeeded in SetDatabaseConnection(...)", EventLogEntryType.Information);
                }
            }
            catch (Exception exc)
            {
                result = false;
                Log.LogEntry(exc);
            }

            return result;
        }

        /// <summary>
        /// Follows the same pattern as CreateReportServerDatabase: generate a rights script through
        /// the provider, verify its HRESULT, and run it locally. Here the script grants the account
        /// from Helper.GetSystemAccountName access to ReportServerDatabaseName.
        /// </summary>
        public static bool GrantDatabaseAccessRights(ManagementClass serverClass, ManagementObject rsInst)
        {
            bool result = true;

            try
            {
                ManagementBaseObject grantInfo = null;
                ManagementBaseObject grantResult = null;
                grantInfo = serverClass.GetMethodParameters("GenerateDatabaseRightsScript");
                grantInfo["DatabaseName"] = ReportServerDatabaseName;
                grantInfo["UserName"] = Helper.GetSystemAccountName();
                // IsWindowsUser true marks the name as a Windows login rather than a SQL login,
                // and IsRemote false generates rights for an account on this machine.
                grantInfo["IsWindowsUser"] = true;
                grantInfo["IsRemote"] = false; // Report Server and Sql Server are on the same machine
                grantResult = rsInst.InvokeMethod("GenerateDatabaseRightsScript", grantInfo, null);

                string script;

                if (VerifyHRESULT("GenerateDatabaseRightsScript", grantResult["HRESULT"], null))
                {
                    script = grantResult["script"].ToString();
                    result = ExecDatabaseScript(script);
                }
                else
                {
                    result = false;
                }

                if (result)
                {
                    Log.LogEntry("Succeeded in GrantDatabaseAccessRights(...)", EventLogEntryType.Information);
                }
            }
            catch (Exception exc)
            {
                result = false;
                Log.LogEntry(exc);
            }

            return result;
        }

        /// <summary>
        /// Reads the instance's InstallationID property and passes it back to the provider's
        /// InitializeReportServer, then returns the HRESULT check. Any exception, such as a missing
        /// property or null arguments, yields false.
        /// </summary>
        public static bool InitializeReportServer(ManagementClass serverClass, ManagementObject rsInst)
        {
            bool result = true;

            try
            {
                ManagementBaseObject initInfo = null;
                ManagementBaseObject initResult = null;

                string installationId = rsInst.GetPropertyValue("InstallationID").ToString();

                initInfo = serverClass.GetMethodParameters("InitializeReportServer");
                initInfo["InstallationID"] = installationId;
                initResult = rsInst.InvokeMethod("InitializeReportServer", initInfo, null);

                result = VerifyHRESULT("InitializeReportServer", initResult["HRESULT"], null);

                if (result)
                {
                    Log.LogEntry("Succeeded in InitializeReportServer(...)", EventLogEntryType.Information);
                }
            }
            catch (Exception exc)
            {
                result = false;
                Log.LogEntry(exc);
            }
            return result;
        }

        /// <summary>
        /// Makes three provider calls in order: remove the existing port-80 reservation for the
        /// application, set its virtual directory to url, and reserve port 80 again. The
        /// reservation is attempted only when the virtual directory was set, and result reflects
        /// the last call made.
        /// </summary>
        public static bool SetReportServiceUrl(ManagementClass serverClass, ManagementObject rsInst, string application, string url)
        {
            bool result = true;
            try
            {
                ManagementBaseObject urlInfo = null;
                ManagementBaseObject urlResult = null;

                // so, remove the existing URLs first
                string strRemoveURL = "http://+:80";

                // The + host is the HTTP.sys strong wildcard, so this string matches every host
                // name on port 80. The same string is reserved again below.
                urlInfo = serverClass.GetMethodParameters("RemoveURL");
                urlInfo["Application"] = application;
                urlInfo["URLString"] = strRemoveURL;
                urlInfo["Lcid"] = 1033; // US English
                urlResult = rsInst.InvokeMethod("RemoveURL", urlInfo, null);

                // NOTE: errors of this call are ignored.
                VerifyHRESULT("RemoveURL", urlResult["HRESULT"], null);

                // urlInfo is fetched again from GetMethodParameters before each call because each
                // provider method has its own parameter set. Reusing the RemoveURL object would
                // send the wrong fields.
                urlInfo = serverClass.GetMethodParameters("SetVirtualDirectory");
                urlInfo["Application"] = application;
                urlInfo["VirtualDirectory"] = url;
                urlInfo["Lcid"] = 1033; // US English
                urlResult = rsInst.InvokeMethod("SetVirtualDirectory", urlInfo, null);
                // SetVirtualDirectory also returns an Error string, so a failure is logged with
                // the provider's text as well as the HRESULT.
                result = VerifyHRESULT("SetVirtualDirectory", urlResult["HRESULT"], urlResult["Error"] as string);

                if (result)
                {
                    // reserve the URL to complete the process
                    string rsv_szUrl = "http://+:80";

                    urlInfo = serverClass.GetMethodParameters("ReserveURL");
                    urlInfo["Application"] = application;
                    urlInfo["URLString"] = rsv_szUrl;
                    urlInfo["Lcid"] = 1033; // US English
                    urlResult = rsInst.InvokeMethod("ReserveURL", urlInfo, null);
                    result = VerifyHRESULT("Reserve URL: " + rsv_szUrl, urlResult["HRESULT"], urlResult["Error"] as string);
                }

                if (result)
                {
                    Log.LogEntry(string.Format("Succeeded in SetReportServiceUrl({0}={1})", application, url), EventLogEntryType.Information);
                }
            }
            catch (Exception exc)
            {
                result = false;
                Log.LogEntry(exc);
            }
            return result;
        }

        /// <summary>
        /// Turns the Windows service, web service and Report Manager on or off together with one
        /// SetServiceState call. Null arguments make it a no-op, and the outcome is only logged. It
        /// has no try, so a WMI exception here propagates out of ConfigureReportingServices.
        /// </summary>
        private static void SetReportingServicesState(ManagementClass serverClass, ManagementObject rsInst, bool enable)
        {
            if (serverClass == null || rsInst == null)
                return;

            bool result = true;

            ManagementBaseObject state = serverClass.GetMethodParameters("SetServiceState");
            state["EnableWindowsService"] = enable;
            state["EnableWebService"] = enable;
            state["EnableReportManager"] = enable;
            ManagementBaseObject results = rsInst.InvokeMethod("SetServiceState", state, null);

            if (enable)
            {
                result = VerifyHRESULT("Enabling reporting services", results["HRESULT"], null);
            }
            else
            {
                result = VerifyHRESULT("Disabling reporting services", results["HRESULT"], null);
            }

            if (result)
            {
                Log.LogEntry("Succeeded in SetReportingServicesState() to " + enable + ".", EventLogEntryType.Information);
            }
        }

        #endregion

        #region SetOption.exe

        /// <summary>
        /// Install Maximizer Extension Modules
        /// </summary>
        public static int InstallMaximizerExtensionModules(string instanceName, string reportServerUrl, string maxAuthServerUrl, bool useSSL, string szSetupVer)
        {
            // Returns 0 once the install path is found, whatever happens to the individual edits,
            // and -1 only when the path lookup fails. Each file is edited in its own try, so a
            // failure in one is logged and the remaining edits and the restart still run.
            Log.LogEntry(string.Format("InstallMaximizerExtensionModules(\"{0}\", \"{1}\", \"{2}\")", instanceName, reportServerUrl, maxAuthServerUrl ));

            // The returned path always ends with a backslash, and every concatenation below relies
            // on that.
            string path = GetReportingServiceInstalledPath(instanceName);
            if (path != null)
            {
                //Backup the original file first
                string folderPath = string.Format("{0}ReportManager\\cfg.backup_{1}\\", path, szSetupVer);
                // The backup folders are named after szSetupVer. For example, version 5.0 gives
                // <path>ReportManager\cfg.backup_5.0\, and uninstall must be called with the same
                // szSetupVer to find them.
                if (!Directory.Exists(folderPath))
                    Directory.CreateDirectory(folderPath);

                string serverFolderPath = string.Format("{0}ReportServer\\cfg.backup_{1}\\", path, szSetupVer);
                if (!Directory.Exists(serverFolderPath))
                    Directory.CreateDirectory(serverFolderPath);
                // A backup already there is kept: on a repeated install of the same version the
                // files are already edited, and the backup holds the originals.

                // Editing Report Manager Web.config
                try
                {
                    // Report Manager's web.config has impersonation turned off and three
                    // appSettings entries added or updated. Each entry is found by its key
                    // attribute, so a rerun updates it instead of adding a duplicate.
                    string webConfigPath = string.Format("{0}ReportManager\\web.config", path);
                    XmlDocument webDoc = new XmlDocument();
                    webDoc.Load(webConfigPath);

                    // Turn off impersonation
                    XmlElement identityElement = (XmlElement)webDoc.SelectSingleNode("/configuration/system.web/identity");
                    identityElement.SetAttribute("impersonate", "false");

                    XmlElement appSettingsElement = (XmlElement)webDoc.SelectSingleNode("/configuration/appSettings");
                    XmlElement reportServerElement = (XmlElement)appSettingsElement.SelectSingleNode("add[@key='ReportServer']");
                    if (reportServerElement == null)
                    {
                        reportServerElement = webDoc.CreateElement("add");
                        reportServerElement.SetAttribute("key", "ReportServer");
                        appSettingsElement.AppendChild(reportServerElement);
                    }
                    // The ReportServer value is the local machine name, so Report Manager is
                    // pointed at a report server on the same host.
                    reportServerElement.SetAttribute("value", Environment.MachineName);

                    XmlElement instanceElement = (XmlElement)appSettingsElement.SelectSingleNode("add[@key='ReportServerInstance']");
                    if (instanceElement == null)
                    {
                        instanceElement = webDoc.CreateElement("add");
                        instanceElement.SetAttribute("key", "ReportServerInstance");
                        appSettingsElement.AppendChild(instanceElement);
                    }
                    // The instance is stored with an RS_ prefix; instance X becomes RS_X, the same
                    // form used in the WMI namespace path.
                    instanceElement.SetAttribute("value", string.Format("RS_{0}", instanceName));

                    XmlElement maxAuthSvrElement = (XmlElement)appSettingsElement.SelectSingleNode("add[@key='MaxAuthWebServicesUrl']");
                    if (maxAuthSvrElement == null)
                    {
                        maxAuthSvrElement = webDoc.CreateElement("add");
                        maxAuthSvrElement.SetAttribute("key", "MaxAuthWebServicesUrl");
                        appSettingsElement.AppendChild(maxAuthSvrElement);
                    }
                    maxAuthSvrElement.SetAttribute("value", maxAuthServerUrl);

                    // backup the original file into .backup_Ver folder
                    if (!File.Exists(string.Format("{0}web.config", folderPath)))
                        File.Copy(webConfigPath, string.Format("{0}web.config", folderPath), true);
                    // The copy runs after the in-memory edits but before Save, so it captures the
                    // file still on disk. File.Exists keeps only the first copy.
                    webDoc.Save(webConfigPath);

                    Log.LogEntry(string.Format("{0} file has been configured.", webConfigPath), EventLogEntryType.Information);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                try
                {
                    // Editing ReportManager rsmgrpolicy.config
                    string mangerPolicyPath = string.Format("{0}ReportManager\\rsmgrpolicy.config", path);
                    XmlDocument mangerPolicyDoc = new XmlDocument();
                    mangerPolicyDoc.Load(mangerPolicyPath);
                    XmlElement codeGroupElement = (XmlElement)mangerPolicyDoc.SelectSingleNode("/configuration/mscorlib/security/policy/PolicyLevel/CodeGroup/CodeGroup");
                    // The XPath takes the first code group nested under the root code group,
                    // whatever its name, and sets its permission set to FullTrust.
                    codeGroupElement.SetAttribute("PermissionSetName", "FullTrust");

                    // backup the original file into .backup_Ver folder
                    if (!File.Exists(string.Format("{0}rsmgrpolicy.config", folderPath)))
                        File.Copy(mangerPolicyPath, string.Format("{0}rsmgrpolicy.config", folderPath), true);
                    mangerPolicyDoc.Save(mangerPolicyPath);

                    Log.LogEntry(string.Format("{0} file has been configured.", mangerPolicyPath), EventLogEntryType.Information);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                // Editing RSServer rsreportserver.config
                try
                {
                    // rsreportserver.config takes most of the changes: a Custom authentication
                    // type, security and authentication extensions that point at the extension
                    // assembly, the custom logon UI, and the report server URL.
                    string rsreportserverConfigPath = string.Format("{0}ReportServer\\rsreportserver.config", path);
                    XmlDocument rsConfigDoc = new XmlDocument();
                    rsConfigDoc.Load(rsreportserverConfigPath);

                    // Change the system to Use Forms Authentication
                    // <AuthenticationTypes>
                    //	<Custom/>
                    // </AuthenticationTypes>
                    // <EnableAuthPersistence>true</EnableAuthPersistence>	
                    XmlElement authElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/Authentication");
                    // The Authentication section is rewritten only if it already exists; this code
                    // never creates one.
                    if (authElement != null)
                    {
                        XmlElement authTypesElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/Authentication/AuthenticationTypes");
                        if (authTypesElement == null)
                        {
                            authTypesElement = rsConfigDoc.CreateElement("AuthenticationTypes");
                            authElement.AppendChild(authTypesElement);
                        }
                        // Clearing InnerXml removes every existing authentication type, so Custom
                        // becomes the only one, and a rerun produces the same result.
                        authTypesElement.InnerXml = "";
                        XmlElement customElement = rsConfigDoc.CreateElement("Custom");
                        authTypesElement.AppendChild(customElement);

                        XmlElement persistElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/Authentication/EnableAuthPersistence");
                        if (persistElement == null)
                        {
                            persistElement = rsConfigDoc.CreateElement("EnableAuthPersistence");
                            authElement.AppendChild(persistElement);
                        }
                        persistElement.InnerText = "true";
                    }

                    // Modify the Security extensions
                    XmlElement securityElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/Extensions/Security");
                    // Only the first Extension child is reused and overwritten; any further
                    // security extensions are left as they are.
                    XmlElement extensionElement = (XmlElement)securityElement.SelectSingleNode("Extension");
                    if (extensionElement == null)
                    {
                        extensionElement = rsConfigDoc.CreateElement("Extension");
                        securityElement.AppendChild(extensionElement);
                    }
                    extensionElement.SetAttribute("Name", "Forms");
                    // The Type value is "namespace.class,assembly". The assembly name must match
                    // the DLL that the rssrvpolicy.config code group below grants FullTrust in
                    // ReportServer\bin.
                    extensionElement.SetAttribute("Type", "Maximizer.ReportingServices.Extension.AuthorizationExtension,Maximizer.ReportingServices.Extension");

                    XmlElement configElement = (XmlElement)extensionElement.SelectSingleNode("Configuration");
                    if (configElement == null)
                    {
                        configElement = rsConfigDoc.CreateElement("Configuration");
                        extensionElement.AppendChild(configElement);
                    }
                    XmlElement authorizationElement = (XmlElement)configElement.SelectSingleNode("MaximizerAuthorization");
                    if (authorizationElement == null)
                    {
                        authorizationElement = rsConfigDoc.CreateElement("MaximizerAuthorization");
                        configElement.AppendChild(authorizationElement);
                    }
                    XmlElement adminElement = (XmlElement)authorizationElement.SelectSingleNode("AdminUsers");
                    if (adminElement == null)
                    {
                        adminElement = rsConfigDoc.CreateElement("AdminUsers");
                        authorizationElement.AppendChild(adminElement);
                    }
                    XmlElement userNmeElement = null;
                    // The admin entry is matched by its text, whatever its element name, so a
                    // rerun does not add a second MASTER entry.
                    foreach (XmlElement each in adminElement.ChildNodes)
                    {
                        if (each.InnerText == "MASTER")
                        {
                            userNmeElement = each;
                            break;
                        }
                    }
                    if (userNmeElement == null)
                    {
                        userNmeElement = rsConfigDoc.CreateElement("UserName");
                        userNmeElement.InnerText = "MASTER";
                        adminElement.AppendChild(userNmeElement);
                    }
                    XmlElement maxAuthorElement = (XmlElement)authorizationElement.SelectSingleNode("MaxAuthWebServicesUrl");
                    if (maxAuthorElement == null)
                    {
                        maxAuthorElement = rsConfigDoc.CreateElement("MaxAuthWebServicesUrl");
                        authorizationElement.AppendChild(maxAuthorElement);
                    }
                    maxAuthorElement.InnerText = maxAuthServerUrl;
                    XmlElement modeElement = (XmlElement)authorizationElement.SelectSingleNode("MaintenanceMode");
                    if (modeElement == null)
                    {
                        modeElement = rsConfigDoc.CreateElement("MaintenanceMode");
                        authorizationElement.AppendChild(modeElement);
                    }
                    // MaintenanceMode is set to True here and again in the authentication block
                    // below, and both blocks get the same MaxAuthWebServicesUrl.
                    modeElement.InnerText = "True";

                    // Modify the Authentication extensions
                    XmlElement authenticationElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/Extensions/Authentication");
                    // extensionElement is reused for the Authentication section, where the same
                    // first-Extension rule applies.
                    extensionElement = (XmlElement)authenticationElement.SelectSingleNode("Extension");
                    if (extensionElement == null)
                    {
                        extensionElement = rsConfigDoc.CreateElement("Extension");
                        authenticationElement.AppendChild(extensionElement);
                    }
                    extensionElement.SetAttribute("Name", "Forms");
                    extensionElement.SetAttribute("Type", "Maximizer.ReportingServices.Extension.AuthenticationExtension,Maximizer.ReportingServices.Extension");

                    configElement = (XmlElement)extensionElement.SelectSingleNode("Configuration");
                    if (configElement == null)
                    {
                        configElement = rsConfigDoc.CreateElement("Configuration");
                        extensionElement.AppendChild(configElement);
                    }
                    XmlElement maximizerAuthenticationElement = (XmlElement)configElement.SelectSingleNode("MaximizerAuthentication");
                    if (maximizerAuthenticationElement == null)
                    {
                        maximizerAuthenticationElement = rsConfigDoc.CreateElement("MaximizerAuthentication");
                        configElement.AppendChild(maximizerAuthenticationElement);
                    }
                    maxAuthorElement = (XmlElement)maximizerAuthenticationElement.SelectSingleNode("MaxAuthWebServicesUrl");
                    if (maxAuthorElement == null)
                    {
                        maxAuthorElement = rsConfigDoc.CreateElement("MaxAuthWebServicesUrl");
                        maximizerAuthenticationElement.AppendChild(maxAuthorElement);
                    }
                    maxAuthorElement.InnerText = maxAuthServerUrl;
                    modeElement = (XmlElement)maximizerAuthenticationElement.SelectSingleNode("MaintenanceMode");
                    if (modeElement == null)
                    {
                        modeElement = rsConfigDoc.CreateElement("MaintenanceMode");
                        maximizerAuthenticationElement.AppendChild(modeElement);
                    }
                    modeElement.InnerText = "True";

                    // Modify the UI extensions
                    // <CustomAuthenticationUI>
                    // <loginUrl>/Pages/UILogon.aspx</loginUrl>
                    // <UseSSL>False</UseSSL>
                    // <PassThroughCookies>
                    //  <PassThroughCookie>MaxLoginString</PassThroughCookie>
                    // </PassThroughCookies>
                    // </CustomAuthenticationUI>
                    XmlElement uiElement = (XmlElement)rsConfigDoc.SelectSingleNode("/Configuration/UI");
                    XmlElement customUIElement = (XmlElement)uiElement.SelectSingleNode("CustomAuthenticationUI");
                    if (customUIElement == null)
                    {
                        customUIElement = rsConfigDoc.CreateElement("CustomAuthenticationUI");
                        uiElement.AppendChild(customUIElement);
                    }
                    XmlElement loginUrlElement = (XmlElement)customUIElement.SelectSingleNode("loginUrl");
                    if (loginUrlElement == null)
                    {
                        loginUrlElement = rsConfigDoc.CreateElement("loginUrl");
                        customUIElement.AppendChild(loginUrlElement);
                    }
                    // The login page path is fixed. Only UseSSL depends on the caller: useSSL true
                    // writes "True" and false writes "False".
                    loginUrlElement.InnerText = "/Pages/UILogon.aspx";

                    XmlElement sslElement = (XmlElement)customUIElement.SelectSingleNode("UseSSL");
                    if (sslElement == null)
                    {
                        sslElement = rsConfigDoc.CreateElement("UseSSL");
                        customUIElement.AppendChild(sslElement);
                    }
                    sslElement.InnerText = useSSL ? "True" : "False";

                    XmlElement passElement = (XmlElement)customUIElement.SelectSingleNode("PassThroughCookies");
                    if (passElement == null)
                    {
                        passElement = rsConfigDoc.CreateElement("PassThroughCookies");
                        customUIElement.AppendChild(passElement);
                    }
                    XmlElement cookieElement = null;
                    // Like the admin list, the pass-through cookie is matched by its text, so it
                    // is added only once across reruns.
                    foreach (XmlElement each in passElement.ChildNodes)
                    {
                        if (each.InnerText == "MaxLoginString")
                        {
                            cookieElement = each;
                            break;
                        }
                    }
                    if (cookieElement == null)
                    {
                        cookieElement = rsConfigDoc.CreateElement("PassThroughCookie");
                        cookieElement.InnerText = "MaxLoginString";
                        passElement.AppendChild(cookieElement);
                    }
                    XmlElement reportUrlElement = (XmlElement)uiElement.SelectSingleNode("ReportServerUrl");
                    if (reportUrlElement == null)
                    {
                        reportUrlElement = rsConfigDoc.CreateElement("ReportServerUrl");
                        uiElement.AppendChild(reportUrlElement);
                    }
                    // ReportServerUrl sits directly under UI, not inside CustomAuthenticationUI,
                    // and gets the caller's reportServerUrl.
                    reportUrlElement.InnerText = reportServerUrl;

                    //Backup the original file first
                    if (!File.Exists(string.Format("{0}rsreportserver.config", serverFolderPath)))
                        File.Copy(rsreportserverConfigPath, string.Format("{0}rsreportserver.config", serverFolderPath), true);
                    // The backup goes into the ReportServer backup folder, not the Report Manager
                    // one, because uninstall restores it from serverFolderPath.
                    rsConfigDoc.Save(rsreportserverConfigPath);
                    Log.LogEntry(string.Format("{0} file has been configured.", rsreportserverConfigPath), EventLogEntryType.Information);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                // Editing RSServer rssrvpolicy.config
                try
                {
                    // rssrvpolicy.config gets a FullTrust code group for the extension DLL inside
                    // the FirstMatchCodeGroup. If that group is missing, nothing is changed, saved
                    // or backed up.
                    string rsServerConfigPath = string.Format("{0}ReportServer\\rssrvpolicy.config", path);
                    XmlDocument rsServerConfigDoc = new XmlDocument();
                    rsServerConfigDoc.Load(rsServerConfigPath);

                    // Adds a FullTrust UnionCodeGroup for the extension assembly under the FirstMatchCodeGroup.
                    XmlElement firstMatchElement = (XmlElement)rsServerConfigDoc.SelectSingleNode("/configuration/mscorlib/security/policy/PolicyLevel/CodeGroup/CodeGroup[@class='FirstMatchCodeGroup']");
                    if (firstMatchElement != null)
                    {
                        // First of all, try to get the MaximizerSecurityExtensionCodeGroup node
                        XmlElement maxExtensionCodeGroup = (XmlElement)firstMatchElement.SelectSingleNode("CodeGroup[@Name='MaximizerSecurityExtensionCodeGroup']");

                        // if Maximizer extension node is already exist, we modify the CodeGroup node value directly to make sure it points to maximizer extension node.
                        if (maxExtensionCodeGroup == null)
                        {
                            // if Maximizer extension node is not exist, we need to create that extension node after the $CodeGen$ code group
                            XmlElement firstCodeGroupElement = (XmlElement)firstMatchElement.SelectSingleNode("CodeGroup/IMembershipCondition[@Url='$CodeGen$/*']");
                            XmlElement firstCgExtensionElement = (XmlElement)firstCodeGroupElement.ParentNode;
                            maxExtensionCodeGroup = rsServerConfigDoc.CreateElement("CodeGroup");
                            firstMatchElement.InsertAfter(maxExtensionCodeGroup, firstCgExtensionElement);
                        }
                        // These attributes are set on both new and existing groups, so a rerun
                        // resets them to these values.
                        maxExtensionCodeGroup.SetAttribute("class", "UnionCodeGroup");
                        maxExtensionCodeGroup.SetAttribute("version", "1");
                        maxExtensionCodeGroup.SetAttribute("Name", "MaximizerSecurityExtensionCodeGroup");
                        maxExtensionCodeGroup.SetAttribute("Description", "Maximizer Security Extension - Maximizer.ReportingServices.Extension.dll");
                        maxExtensionCodeGroup.SetAttribute("PermissionSetName", "FullTrust");

                        // Get the condition node under the maximizer extension code group
                        XmlElement condtitionElement = (XmlElement)maxExtensionCodeGroup.SelectSingleNode("IMembershipCondition");
                        // If the condition node is not exist, we need to create it.
                        if (condtitionElement == null)
                        {
                            condtitionElement = rsServerConfigDoc.CreateElement("IMembershipCondition");
                            maxExtensionCodeGroup.AppendChild(condtitionElement);
                        }
                        condtitionElement.SetAttribute("class", "UrlMembershipCondition");
                        condtitionElement.SetAttribute("version", "1");
                        // The condition URL is built from path. For example, "C:\RS\" gives
                        // "C:\RS\ReportServer\bin\" followed by the DLL name.
                        condtitionElement.SetAttribute("Url", string.Format("{0}ReportServer\\bin\\Maximizer.ReportingServices.Extension.dll", path));

                        if (!File.Exists(string.Format("{0}rssrvpolicy.config", serverFolderPath)))
                            File.Copy(rsServerConfigPath, string.Format("{0}rssrvpolicy.config", serverFolderPath), true);
                        rsServerConfigDoc.Save(rsServerConfigPath);
                        Log.LogEntry(string.Format("{0} file has been configured.", rsServerConfigPath), EventLogEntryType.Information);
                    }
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                //Editing ReportServer web.config

                try
                {
                    // The ReportServer web.config gets forms authentication with fixed cookie
                    // settings, impersonation turned off, and anonymous users denied.
                    string webConfigFilePath = string.Format("{0}ReportServer\\web.config", path);
                    XmlDocument webConfigDoc = new XmlDocument();
                    webConfigDoc.Load(webConfigFilePath);

                    // Edit the webConfig file to enable forms authentication.
                    XmlElement authenElement = (XmlElement)webConfigDoc.SelectSingleNode("configuration/system.web/authentication");
                    if (authenElement != null)
                    {
                        // The mode and the forms settings are applied only when an authentication
                        // element exists; none is created.
                        authenElement.SetAttribute("mode", "Forms");

                        XmlElement formsElement = (XmlElement)authenElement.SelectSingleNode("forms");
                        if (formsElement == null)
                        {
                            formsElement = webConfigDoc.CreateElement("forms");
                            authenElement.AppendChild(formsElement);
                        }

                        formsElement.SetAttribute("loginUrl", "logon.aspx");
                        formsElement.SetAttribute("name", "sqlAuthCookie");
                        // Forms timeout is measured in minutes, so the sqlAuthCookie lasts 60
                        // minutes, and its path "/" covers the whole site.
                        formsElement.SetAttribute("timeout", "60");
                        formsElement.SetAttribute("path", "/");
                    }

                    XmlElement identityElement = (XmlElement)webConfigDoc.SelectSingleNode("/configuration/system.web/identity");
                    if (identityElement != null)
                    {
                        identityElement.SetAttribute("impersonate", "false");
                    }

                    XmlElement denyElement;
                    XmlElement authoElement = (XmlElement)webConfigDoc.SelectSingleNode("/configuration/system.web/authorization");
                    if (authoElement == null)
                    {
                        authoElement = webConfigDoc.CreateElement("authorization");

                        XmlElement webElement = (XmlElement)webConfigDoc.SelectSingleNode("/configuration/system.web");
                        webElement.AppendChild(authoElement);
                    }
                    denyElement = (XmlElement)authoElement.SelectSingleNode("deny");
                    if (denyElement == null)
                    {
                        denyElement = webConfigDoc.CreateElement("deny");
                        authoElement.AppendChild(denyElement);
                    }
                    // users="?" denies anonymous users, so every request must first carry the
                    // forms cookie. The first deny element found is reused, so reruns do not add
                    // more.
                    denyElement.SetAttribute("users", "?");

                    if (!File.Exists(string.Format("{0}web.config", serverFolderPath)))
                        File.Copy(webConfigFilePath, string.Format("{0}web.config", serverFolderPath), true);
                    webConfigDoc.Save(webConfigFilePath);
                    Log.LogEntry(string.Format("{0} file has been configured.", webConfigFilePath), EventLogEntryType.Information);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                // restart  the Reporting Service
                try
                {
                    // The Windows service is named ReportServer for the default instance
                    // MSSQLSERVER, and ReportServer$ followed by the instance name for named
                    // instances, for example ReportServer$X.
                    string rs_instance_access_name = @"ReportServer";
                    if (instanceName != @"MSSQLSERVER")
                        rs_instance_access_name += @"$" + instanceName;

                    ServiceController sc = new ServiceController(rs_instance_access_name, Environment.MachineName);
                    // Stop throws if the service is not running. That skips the restart, and the
                    // catch only logs it.
                    sc.Stop();
                    // WaitForStatus without a timeout blocks until the service reaches the state,
                    // however long that takes.
                    sc.WaitForStatus(ServiceControllerStatus.Stopped);
                    sc.Start();
                    sc.WaitForStatus(ServiceControllerStatus.Running);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                return 0;
            }
            else
            {
                Log.LogEntry(string.Format("InstallMaximizerExtensionModules: Cannot find the local installed path for {0}", instanceName), EventLogEntryType.Error);
                return -1;
            }
        }

        /// <summary>
        /// Uninstall Maximizer Extension Modules
        /// </summary>
        public static int UninstallMaximizerExtensionModules(string instanceName, string szSetupVer)
        {
            // Reverses the install by copying each backed-up file over the live one, restarting
            // the service and deleting both backup folders. The copies sit outside any try, so a
            // missing backup file throws to the caller before the restart.
            Log.LogEntry(string.Format("UninstallMaximizerExtensionModules(\"{0}\")", instanceName));

            string path = GetReportingServiceInstalledPath(instanceName);
            if (path != null)
            {
                string folderPath;
                string serverFolderPath;

                // Revert Report Manager Config
                folderPath = string.Format("{0}ReportManager\\cfg.backup_{1}\\", path, szSetupVer);
                // szSetupVer must equal the value used at install time, or folderPath points at a
                // folder without the backups.
                File.Copy(string.Format("{0}web.config", folderPath), string.Format("{0}ReportManager\\web.config", path), true);
                File.Copy(string.Format("{0}rsmgrpolicy.config", folderPath), string.Format("{0}ReportManager\\rsmgrpolicy.config", path), true);

                // Revert RSServer Config
                serverFolderPath = string.Format("{0}ReportServer\\cfg.backup_{1}\\", path, szSetupVer);
                // The file is written to Web.config with a capital W. Windows file names ignore
                // case, so this overwrites the file that the install edited.
                File.Copy(string.Format("{0}web.config", serverFolderPath), string.Format("{0}ReportServer\\Web.config", path), true);
                File.Copy(string.Format("{0}rssrvpolicy.config", serverFolderPath), string.Format("{0}ReportServer\\rssrvpolicy.config", path), true);
                File.Copy(string.Format("{0}rsreportserver.config", serverFolderPath), string.Format("{0}ReportServer\\rsreportserver.config", path), true);

                // restart  the Reporting Service
                try
                {
                    string rs_instance_access_name = @"ReportServer";
                    if (instanceName != @"MSSQLSERVER")
                        rs_instance_access_name += @"$" + instanceName;

                    ServiceController sc = new ServiceController(rs_instance_access_name, Environment.MachineName);
                    sc.Stop();
                    sc.WaitForStatus(ServiceControllerStatus.Stopped);
                    sc.Start();
                    sc.WaitForStatus(ServiceControllerStatus.Running);

                    // delete the cfg.backup folders
                    Directory.Delete(folderPath, true);
                    // The folders are deleted only after a successful restart, so a restart
                    // failure leaves the backups in place for another attempt.
                    Directory.Delete(serverFolderPath, true);
                }
                catch (Exception ex)
                {
                    Log.LogEntry(ex);
                }

                // This returns 0 even if the restart or the folder deletion failed, because those
                // errors are only logged.
                return 0;
            }
            else
            {
                Log.LogEntry(string.Format("UninstallMaximizerExtensionModules: Cannot find the local installed path for {0}", instanceName), EventLogEntryType.Error);
                return -1;
            }


        }

        /// <summary>
        ///	local function, get report service installed path in local machine
        /// </summary>
        private static string GetReportingServiceInstalledPath(string instanceName)
        {
            // Returns null when any key or value along the way is missing, and both install and
            // uninstall turn that into -1.
            string strPath = null;
            // This is the same two-step lookup as GetReportServerUrls: the instance name leads to
            // an instance ID, then to that ID's Setup key. Here SQLPath is read instead of
            // Version.
            RegistryKey key1 = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\RS");
            if (key1 != null)
            {
                object val = key1.GetValue(instanceName);
                if (val != null)
                {
                    RegistryKey key2 = Registry.LocalMachine.OpenSubKey(string.Format(@"SOFTWARE\Microsoft\Microsoft SQL Server\{0}\Setup", val.ToString()));
                    if (key2 != null)
                    {
                        val = key2.GetValue("SQLPath");
                        if (val != null)
                        {
                            strPath = val.ToString();
                        }

                        // A trailing backslash is added so callers can append folder names
                        // directly; for example, "C:\RS" becomes "C:\RS\".
                        if (strPath != null && !strPath.EndsWith(@"\"))
                        {
                            strPath += @"\";
                        }

                        key2.Close();
                    }
                }
                key1.Close();
            }
            return strPath;
        }
        #endregion
    }
}
