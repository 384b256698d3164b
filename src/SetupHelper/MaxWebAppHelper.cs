using System;

namespace SetupHelper
{
    /// <summary>
    /// Applies the choices of the MaxConfigureVirtualApps page to the web server.
    /// </summary>
    internal static class MaxWebAppHelper
    {
        // The page's web applications that carry an Enabled flag: parameters "<app>Name", "<app>Enabled".
        private static readonly string[] WebApps = { "WebAccess", "Admin", "Customer", "Partner", "Wireless" };

        /// <summary>
        /// Turns each web application of the module on or off as its Enabled flag says: the IIS
        /// application named as on the page whose folder lies in moduleFolder serves its pages when
        /// enabled and nothing when disabled. Returns 0, or IISHelper.ERR_FAILED when IIS refused one.
        /// </summary>
        internal static int EnableWebApps(string moduleFolder, string iniFile)
        {
            string section = Program.WizardPageId.MaxConfigureVirtualApps.ToString();
            int result = 0;

            foreach (string webApp in WebApps)
            {
                string name = INIHelper.ReadValue(iniFile, section, webApp + "Name");
                bool enabled = INIHelper.ReadValue(iniFile, section, webApp + "Enabled") == true.ToString();

                if (String.IsNullOrEmpty(name))
                {
                    continue;
                }
                foreach (string appName in IISHelper.FindApplications(name, moduleFolder))
                {
                    if (IISHelper.SetAccessPolicy(appName, enabled ? IISHelper.AccessEnabled : IISHelper.AccessDisabled) != 0)
                    {
                        result = IISHelper.ERR_FAILED;
                    }
                }
            }
            return result;
        }
    }
}
