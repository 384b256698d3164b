/*
 * Runs the IIS tasks under the ExecCommand verb and checks their effect by parsing
 * applicationHost.config through the helpers Sites, App and Section. The constructor sets windir
 * for the whole process to a new folder holding the appcmd.exe copy, so tasks run after it use
 * that copy. NewSite chains CreateWebsite and CreateVDirectory and asserts that each returns 0. In
 * the cases shown, the tasks return 0 on success, -1 for an unknown or duplicate target and -9999
 * for a missing port.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace SetupHelper.Tests
{
    /// <summary>
    /// The IIS tasks through Program.Main. Each test gets a web server of its own: a copy of the
    /// appcmd.exe stand-in under a new %windir%, whose applicationHost.config is read back.
    /// </summary>
    public class IisTests
    {
        /// <summary>
        /// Static, so the search for appcmd.exe runs once and all tests copy the same file.
        /// </summary>
        private static readonly string AppCmd = FindAppCmd();
        private readonly string config;

        public IisTests()
        {
            // For example, <Dir>/windows.<guid>/system32/inetsrv. The new guid keeps each test's
            // web server apart.
            string inetsrv = Path.Combine(JobTests.Dir, "windows." + Guid.NewGuid().ToString("N"), "system32", "inetsrv");
            Directory.CreateDirectory(inetsrv);
            File.Copy(AppCmd, Path.Combine(inetsrv, "appcmd.exe"));
            // Two GetDirectoryName calls strip inetsrv and then system32, so windir becomes the
            // windows.<guid> folder.
            System.Environment.SetEnvironmentVariable("windir", Path.GetDirectoryName(Path.GetDirectoryName(inetsrv)));
            // Nothing here creates the config file. The tests read it only after a task has run
            // appcmd.
            config = Path.Combine(inetsrv, "config", "applicationHost.config");
        }

        private static string FindAppCmd()
        {
            // Walks up from the base folder to the first ancestor that holds
            // stubs/bin/system32/inetsrv/appcmd.exe. The loop has no other exit.
            for (DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); ; dir = dir.Parent)
            {
                string file = Path.Combine(dir.FullName, "stubs", "bin", "system32", "inetsrv", "appcmd.exe");
                if (File.Exists(file))
                {
                    return file;
                }
            }
        }

        private static int Run(params string[] args)
        {
            // Puts ExecCommand in front, so Run("CreateWebsite", "Web", ...) passes ExecCommand
            // CreateWebsite Web ... on to the program.
            return JobTests.Run(new[] { "ExecCommand" }.Concat(args).ToArray());
        }

        private string[] Sites()
        {
            return XDocument.Load(config).Descendants("site").Select(s => (string)s.Attribute("name")).ToArray();
        }

        private XElement App(string site, string path)
        {
            // Single throws unless exactly one site has that name. A missing application gives
            // null, which the delete test relies on. Application paths start with "/", as in
            // "/WebAccess".
            return XDocument.Load(config).Descendants("site").Single(s => (string)s.Attribute("name") == site)
                .Elements("application").SingleOrDefault(a => (string)a.Attribute("path") == path);
        }

        private XElement Section(string location, string section)
        {
            // A location path is either the site, as in "Other", or the site and application, as
            // in "Web/WebAccess". Null means no location was written, which lets tests assert that
            // a section is absent.
            XElement found = XDocument.Load(config).Root.Elements("location").SingleOrDefault(l => (string)l.Attribute("path") == location);
            return found == null ? null : found.Element("system.webServer").Element(section);
        }

        private void NewSite(string name, string port, params string[] apps)
        {
            Assert.Equal(0, Run("CreateWebsite", name, "/srv/" + name, port));
            foreach (string app in apps)
            {
                // Each app is given as "Name=path", for example "WebAccess=/srv/wa", and is split
                // on '='.
                Assert.Equal(0, Run("CreateVDirectory", name, app.Split('=')[0], app.Split('=')[1]));
            }
        }

        [Fact]
        public void CreateWebsiteAddsTheSiteOnItsFolderAndPort()
        {
            // The verbatim string ends in a double quote, C:\inetpub\web\" followed by a quote.
            // The stored physicalPath below shows that the task drops it.
            Assert.Equal(0, Run("CreateWebsite", "Web", @"C:\inetpub\web\""", "8080"));
            XElement site = XDocument.Load(config).Descendants("site").Single();
            Assert.Equal("Web", (string)site.Attribute("name"));
            Assert.Equal(@"C:\inetpub\web\", (string)site.Descendants("virtualDirectory").Single().Attribute("physicalPath"));
            Assert.Equal("*:8080:", (string)site.Descendants("binding").Single().Attribute("bindingInformation"));

            // Without a port the task returns -9999 and adds no site.
            Assert.Equal(-9999, Run("CreateWebsite", "Web2", "/srv/web2"));
            Assert.Equal(new[] { "Web" }, Sites());
        }

        [Fact]
        public void DeleteWebsiteFindsTheSiteByItsPort()
        {
            NewSite("Web", "8080");
            NewSite("Other", "8081");
            // The site is found by its port, so 8081 removes Other. A second delete finds nothing,
            // returns -1 and leaves Web.
            Assert.Equal(0, Run("DeleteWebsite", "8081"));
            Assert.Equal(new[] { "Web" }, Sites());
            Assert.Equal(-1, Run("DeleteWebsite", "8081"));
            Assert.Equal(new[] { "Web" }, Sites());
        }

        [Fact]
        public void CreateVDirectoryAddsAnApplicationOnlyToAnExistingSite()
        {
            NewSite("Web", "8080");
            // The space in the path is kept and the trailing double quote is dropped, as with
            // CreateWebsite.
            Assert.Equal(0, Run("CreateVDirectory", "Web", "WebAccess", @"C:\app\web access\"""));
            Assert.Equal(@"C:\app\web access\", (string)App("Web", "/WebAccess").Element("virtualDirectory").Attribute("physicalPath"));

            Assert.Equal(-1, Run("CreateVDirectory", "Nowhere", "Admin", "/srv/admin"));
            // An application that already exists is refused with -1, just like a site that does
            // not exist.
            Assert.Equal(-1, Run("CreateVDirectory", "Web", "WebAccess", "/srv/again"));
            Assert.Equal(new[] { "Web" }, Sites());
        }

        [Fact]
        public void DeleteVDirectoryRemovesTheApplication()
        {
            NewSite("Web", "8080", "WebAccess=/srv/wa", "Admin=/srv/admin");
            Assert.Equal(0, Run("DeleteVDirectory", "Web", "Admin"));
            Assert.Null(App("Web", "/Admin"));
            Assert.NotNull(App("Web", "/WebAccess"));
            Assert.Equal(-1, Run("DeleteVDirectory", "Web", "Admin"));
        }

        [Fact]
        public void InstallVirAppScriptMapsMapsTheAspNetExtensionsOfThatApplication()
        {
            NewSite("Web", "8080", "WebAccess=/srv/wa", "Admin=/srv/admin");
            Assert.Equal(0, Run("InstallVirAppScriptMaps", "Web", "WebAccess"));
            // Exactly these four handler paths, in this order, go under the location
            // Web/WebAccess, and Admin gets no handlers section.
            Assert.Equal(new[] { "*.aspx", "*.asmx", "*.ashx", "*.axd" },
                Section("Web/WebAccess", "handlers").Elements("add").Select(h => (string)h.Attribute("path")));
            Assert.Null(Section("Web/Admin", "handlers"));
        }

        [Fact]
        public void SetMimeTypeAddsTheMapToTheSiteOfThatId()
        {
            NewSite("Web", "8080", "WebAccess=/srv/wa");
            NewSite("Other", "8081");
            // Id 2 selects the second site created, Other, and "/" puts the map on the site
            // itself, under the location Other.
            Assert.Equal(0, Run("SetMimeType", "/", "2", ".xap", "application/x-silverlight-app"));
            XElement map = Section("Other", "staticContent").Element("mimeMap");
            Assert.Equal(".xap", (string)map.Attribute("fileExtension"));
            Assert.Equal("application/x-silverlight-app", (string)map.Attribute("mimeType"));

            // An application name with id 1 puts the map under the location of that application in
            // Web. Id 3 matches no site and gives -1.
            Assert.Equal(0, Run("SetMimeType", "WebAccess", "1", ".json", "application/json"));
            Assert.NotNull(Section("Web/WebAccess", "staticContent"));
            Assert.Equal(-1, Run("SetMimeType", "/", "3", ".json", "application/json"));
        }

        [Fact]
        public void EnableWebAppsAppliesThePageParameters()
        {
            NewSite("Web", "8080", "VWA=/srv/mod/wa", "VAdmin=/srv/mod/admin", "Other=/srv/modules/admin");
            string ini = INIHelper.GetIniFile(Program.WizardPageId.MaxConfigureVirtualApps);
            // The page ini is deleted in finally, so it is removed even when the run throws.
            try
            {
                File.WriteAllText(ini, "[MaxConfigureVirtualApps]\nWebAccessName=VWA\nWebAccessEnabled=True\nAdminName=VAdmin\nAdminEnabled=False\n" +
                    "PartnerName=Other\nPartnerEnabled=True\n");
                // The base folder is /srv/mod/ with a trailing quote. VWA is enabled and gets
                // Read, Script, and VAdmin is disabled and gets None. Other's path
                // /srv/modules/admin shares the text /srv/mod but not the folder /srv/mod/. Other
                // gets no handlers section although PartnerEnabled is True.
                Assert.Equal(0, Run("EnableWebApps", @"/srv/mod/"""));
            }
            finally
            {
                File.Delete(ini);
            }
            Assert.Equal("Read, Script", (string)Section("Web/VWA", "handlers").Attribute("accessPolicy"));
            Assert.Equal("None", (string)Section("Web/VAdmin", "handlers").Attribute("accessPolicy"));
            Assert.Null(Section("Web/Other", "handlers"));
        }
    }
}
