using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;

namespace SetupHelper
{
    /// <summary>
    /// Web sites, their applications (the virtual directories of the web apps), ASP.NET script maps
    /// and MIME maps in IIS, set through IIS's command-line tool appcmd.exe. The first argument of the
    /// site and virtual directory calls is the path of appcmd.exe; null means the one IIS installs in
    /// %windir%\system32\inetsrv. Each call returns 0, or ERR_FAILED when IIS refuses the change (an
    /// unknown site or application, a name already taken) or no site matches.
    /// </summary>
    internal static class IISHelper
    {
        internal const int ERR_FAILED = -1;

        private const string DefaultAppCmd = @"%windir%\system32\inetsrv\appcmd.exe";

        // Handler access of an application that serves its pages, and of one that serves nothing.
        internal const string AccessEnabled = "Read, Script";
        internal const string AccessDisabled = "None";

        // ASP.NET pages, web services, handlers and resources, mapped to the framework's ISAPI module.
        private static readonly string[] ScriptMapExtensions = { "aspx", "asmx", "ashx", "axd" };

        /// <summary>
        /// Adds a site with its root folder and an http binding on all addresses, e.g. "*:8080:".
        /// </summary>
        internal static int CreateWebsite(string appCmd, string siteName, string dirPath, string port, string hostHeader)
        {
            return RunAppCmd(appCmd, String.Format("add site /name:{0} /physicalPath:{1} /bindings:{2}",
                Quote(siteName), Quote(dirPath), Quote("http/*:" + port + ":" + hostHeader)));
        }

        /// <summary>
        /// Deletes the first site bound to this port with this host header.
        /// </summary>
        internal static int DeleteWebsite(string appCmd, int port, string hostHeader)
        {
            XmlElement site = FindSite(appCmd, s => HasBinding(s.GetAttribute("bindings"), port, hostHeader));

            return site == null ? ERR_FAILED : RunAppCmd(appCmd, "delete site " + Quote(site.GetAttribute("SITE.NAME")));
        }

        /// <summary>
        /// Whether a site's bindings ("http/*:80:,https/*:443:") hold one on this port and host header.
        /// </summary>
        internal static bool HasBinding(string bindings, int port, string hostHeader)
        {
            foreach (string binding in bindings.Split(','))
            {
                // protocol/address:port:host; an IPv6 address holds colons of its own
                int hostAt = binding.LastIndexOf(':');
                int portAt = hostAt > 0 ? binding.LastIndexOf(':', hostAt - 1) : -1;

                if (portAt >= 0 && binding.Substring(portAt + 1, hostAt - portAt - 1) == port.ToString() &&
                    String.Compare(binding.Substring(hostAt + 1), hostHeader, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Adds the web application vDirName, in parentPath ("" for the site's root), on the folder dirPath.
        /// </summary>
        internal static int CreateVirtualDirectory(string appCmd, string siteName, string vDirName, string dirPath, string parentPath)
        {
            return RunAppCmd(appCmd, String.Format("add app /site.name:{0} /path:{1} /physicalPath:{2}",
                Quote(siteName), Quote(VirtualPath(parentPath, vDirName)), Quote(dirPath)));
        }

        internal static int DeleteVirtualDirectory(string appCmd, string siteName, string vDirName, string parentPath)
        {
            return RunAppCmd(appCmd, "delete app " + Quote(siteName + VirtualPath(parentPath, vDirName)));
        }

        /// <summary>
        /// Maps the ASP.NET extensions of the application to aspnet_isapi.dll of the running framework.
        /// </summary>
        internal static int InstallScriptMaps(string siteName, string vDirName)
        {
            string isapi = Path.Combine(RuntimeEnvironment.GetRuntimeDirectory(), "aspnet_isapi.dll");

            foreach (string extension in ScriptMapExtensions)
            {
                string handler = String.Format("[name='ASPNET-ISAPI-{0}',path='*.{0}',verb='GET,HEAD,POST,DEBUG',modules='IsapiModule',scriptProcessor='{1}',resourceType='Unspecified']",
                    extension, isapi);

                if (SetConfig(null, siteName + VirtualPath("", vDirName), "handlers", "/+" + Quote(handler)) != 0)
                {
                    return ERR_FAILED;
                }
            }
            return 0;
        }

        /// <summary>
        /// Adds a MIME map (".xap", "application/x-silverlight-app") to the application vDirName ("" or
        /// "/" for the root) of the site with this ID.
        /// </summary>
        internal static int SetMimeTypeProperty(string vDirName, int siteId, string extension, string mimeType)
        {
            XmlElement site = FindSite(null, s => s.GetAttribute("SITE.ID") == siteId.ToString());

            if (site == null)
            {
                return ERR_FAILED;
            }
            return SetConfig(null, site.GetAttribute("SITE.NAME") + VirtualPath("", vDirName), "staticContent",
                "/+" + Quote(String.Format("[fileExtension='{0}',mimeType='{1}']", extension, mimeType)));
        }

        /// <summary>
        /// Names ("Site/App") of the applications at "/name" of any site whose folder lies in folder.
        /// </summary>
        internal static List<string> FindApplications(string name, string folder)
        {
            List<string> found = new List<string>();
            folder = folder.Replace('/', '\\').TrimEnd('\\') + "\\";

            foreach (XmlElement vdir in List(null, "vdir"))
            {
                string appName = vdir.GetAttribute("APP.NAME");

                if (vdir.GetAttribute("path") == "/" &&
                    String.Compare(appName.Substring(appName.IndexOf('/')), "/" + name, true) == 0 &&
                    (vdir.GetAttribute("physicalPath").Replace('/', '\\') + "\\").StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                {
                    found.Add(appName);
                }
            }
            return found;
        }

        /// <summary>
        /// What the handlers of the application may do: AccessEnabled or AccessDisabled.
        /// </summary>
        internal static int SetAccessPolicy(string appName, string accessPolicy)
        {
            return SetConfig(null, appName, "handlers", "/accessPolicy:" + Quote(accessPolicy));
        }

        private static int SetConfig(string appCmd, string configPath, string section, string change)
        {
            return RunAppCmd(appCmd, String.Format("set config {0} /section:system.webServer/{1} {2} /commit:apphost",
                Quote(configPath), section, change));
        }

        private static XmlElement FindSite(string appCmd, Predicate<XmlElement> match)
        {
            return List(appCmd, "site").Find(match);
        }

        private static List<XmlElement> List(string appCmd, string objectName)
        {
            string output;
            List<XmlElement> items = new List<XmlElement>();

            if (RunAppCmd(appCmd, "list " + objectName + " /xml", out output) == 0)
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(output);
                foreach (XmlElement item in doc.DocumentElement.ChildNodes)
                {
                    items.Add(item);
                }
            }
            return items;
        }

        private static string VirtualPath(string parentPath, string vDirName)
        {
            string path = (parentPath + "/" + vDirName).Replace('\\', '/').Trim('/').Replace("//", "/");

            return path.Length == 0 ? "" : "/" + path;
        }

        // A backslash before the closing quote would escape it: doubled, it stays one backslash.
        private static string Quote(string value)
        {
            return "\"" + value + (value.EndsWith("\\") ? "\\\"" : "\"");
        }

        private static int RunAppCmd(string appCmd, string arguments)
        {
            string output;
            return RunAppCmd(appCmd, arguments, out output);
        }

        private static int RunAppCmd(string appCmd, string arguments, out string output)
        {
            output = "";
            try
            {
                ProcessStartInfo info = new ProcessStartInfo(System.Environment.ExpandEnvironmentVariables(appCmd ?? DefaultAppCmd), arguments);
                info.UseShellExecute = false;
                info.CreateNoWindow = true;
                info.RedirectStandardOutput = true;

                using (Process process = Process.Start(info))
                {
                    output = process.StandardOutput.ReadToEnd();
                    process.WaitForExit();
                    if (process.ExitCode == 0)
                    {
                        return 0;
                    }
                    Log.LogEntry("appcmd " + arguments + ": " + output.Trim(), EventLogEntryType.Error);
                }
            }
            catch (Exception ex)
            {
                Log.LogEntry(ex);
            }
            return ERR_FAILED;
        }
    }
}
