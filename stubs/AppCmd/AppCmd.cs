// Stand-in for IIS's command-line tool appcmd.exe (%windir%\system32\inetsrv\appcmd.exe) and the web
// server it manages: the commands SetupHelper's IISHelper runs (add/delete/list site, add/delete app,
// list vdir, set config with /+[...] collection entries and attributes), with IIS's own checks (an
// unknown site or application, a name or collection entry that is already there). The state is kept
// as IIS keeps it, in config\applicationHost.config beside this program; exit code 0 or a Win32 error.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;

static class AppCmd
{
    const int ERROR_INVALID_PARAMETER = 87, ERROR_ALREADY_EXISTS = 183, ERROR_NOT_FOUND = 1168;

    // collection item element and its unique key, per section
    static readonly Dictionary<string, string[]> Collections = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase)
    {
        { "handlers", new[] { "add", "name" } },
        { "staticContent", new[] { "mimeMap", "fileExtension" } },
    };

    static int Main(string[] args)
    {
        // started as %windir%\system32\inetsrv\appcmd.exe, its own path may hold backslashes here
        string file = Path.Combine(Path.GetDirectoryName(typeof(AppCmd).Assembly.Location.Replace('\\', Path.DirectorySeparatorChar)),
            "config", "applicationHost.config");
        XDocument doc = File.Exists(file) ? XDocument.Load(file)
            : new XDocument(new XElement("configuration", new XElement("system.applicationHost", new XElement("sites"))));
        XElement sites = doc.Root.Element("system.applicationHost").Element("sites");

        if (args.Length < 2)
        {
            return Fail(ERROR_INVALID_PARAMETER, "Usage: appcmd <verb> <object> [identifier] [/parameter:value ...]");
        }
        string command = (args[0] + " " + args[1]).ToLowerInvariant();
        string id = args.Length > 2 && !args[2].StartsWith("/") ? args[2] : null;
        List<string> adds = args.Skip(2).Where(a => a.StartsWith("/+")).Select(a => a.Substring(2)).ToList();
        // Only parameters written with a leading slash are read here. appcmd also accepts them
        // with a leading dash. In this stub, a dash-prefixed argument in the identifier position
        // is taken as the identifier, and any later one is dropped.
        Dictionary<string, string> p = args.Skip(2).Where(a => a.StartsWith("/") && !a.StartsWith("/+") && a.Contains(":"))
            .ToDictionary(a => a.Substring(1, a.IndexOf(':') - 1), a => a.Substring(a.IndexOf(':') + 1), StringComparer.OrdinalIgnoreCase);
        string siteName = id == null ? Get(p, "site.name") : id.Split('/')[0];
        XElement site = sites.Elements("site").FirstOrDefault(s => Same((string)s.Attribute("name"), siteName));

        switch (command)
        {
            case "add site":
                string name = Get(p, "name");
                if (sites.Elements("site").Any(s => Same((string)s.Attribute("name"), name)))
                {
                    return Fail(ERROR_ALREADY_EXISTS, "Cannot add duplicate collection entry of type 'site' with unique key attribute 'name' set to '" + name + "'");
                }
                int newId = sites.Elements("site").Select(s => (int)s.Attribute("id")).DefaultIfEmpty(0).Max() + 1;
                XElement bindings = new XElement("bindings");
                foreach (string b in Get(p, "bindings").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    bindings.Add(new XElement("binding", new XAttribute("protocol", b.Split('/')[0]), new XAttribute("bindingInformation", b.Substring(b.IndexOf('/') + 1))));
                }
                sites.Add(new XElement("site", new XAttribute("name", name), new XAttribute("id", newId),
                    App("/", Get(p, "physicalPath")), bindings));
                Console.WriteLine("SITE object \"{0}\" added", name);
                break;
            case "delete site":
                if (site == null)
                {
                    return Fail(ERROR_NOT_FOUND, "Cannot find SITE object with identifier \"" + id + "\"");
                }
                site.Remove();
                Console.WriteLine("SITE object \"{0}\" deleted", id);
                break;
            case "list site":
                // Output is always the XML form, which appcmd gives only with /xml, and every site
                // is reported as Started. By default appcmd prints one text line per site and
                // shows each site's actual state.
                Print(sites.Elements("site").Select(s => new XElement("SITE", new XAttribute("SITE.NAME", (string)s.Attribute("name")),
                    new XAttribute("SITE.ID", (string)s.Attribute("id")), new XAttribute("bindings", String.Join(",",
                    s.Descendants("binding").Select(b => b.Attribute("protocol").Value + "/" + b.Attribute("bindingInformation").Value))),
                    new XAttribute("state", "Started"))));
                return 0;
            case "add app":
            case "delete app":
                string path = id == null ? Get(p, "path") : id.Substring(siteName.Length);
                if (site == null)
                {
                    return Fail(ERROR_NOT_FOUND, "Cannot find SITE object with identifier \"" + siteName + "\"");
                }
                XElement app = site.Elements("application").FirstOrDefault(a => Same((string)a.Attribute("path"), path));
                if (command == "add app")
                {
                    if (app != null)
                    {
                        return Fail(ERROR_ALREADY_EXISTS, "Cannot add duplicate collection entry of type 'application' with unique key attribute 'path' set to '" + path + "'");
                    }
                    site.Element("bindings").AddBeforeSelf(App(path, Get(p, "physicalPath")));
                    Console.WriteLine("APP object \"{0}{1}\" added", siteName, path);
                }
                else
                {
                    if (app == null)
                    {
                        return Fail(ERROR_NOT_FOUND, "Cannot find APP object with identifier \"" + id + "\"");
                    }
                    app.Remove();
                    Console.WriteLine("APP object \"{0}\" deleted", id);
                }
                break;
            case "list vdir":
                Print(sites.Elements("site").SelectMany(s => s.Elements("application").SelectMany(a => a.Elements("virtualDirectory").Select(v =>
                {
                    string appName = s.Attribute("name").Value + a.Attribute("path").Value;
                    return new XElement("VDIR", new XAttribute("VDIR.NAME", appName.TrimEnd('/') + v.Attribute("path").Value),
                        new XAttribute("APP.NAME", appName), new XAttribute("path", v.Attribute("path").Value),
                        new XAttribute("physicalPath", v.Attribute("physicalPath").Value));
                }))));
                return 0;
            case "set config":
                if (id != null && site == null)
                {
                    return Fail(ERROR_NOT_FOUND, "Cannot find requested config path \"MACHINE/WEBROOT/APPHOST/" + id + "\"");
                }
                XElement section = doc.Root;
                if (id != null)
                {
                    section = doc.Root.Elements("location").FirstOrDefault(l => Same((string)l.Attribute("path"), id));
                    if (section == null)
                    {
                        doc.Root.Add(section = new XElement("location", new XAttribute("path", id)));
                    }
                }
                // Each part of the section path is created as an element when it is absent, so any
                // section name is accepted here. appcmd refuses a section that the IIS schema does
                // not define.
                foreach (string part in Get(p, "section").Split('/'))
                {
                    section = section.Element(part) ?? Added(section, new XElement(part));
                }
                foreach (string add in adds)
                {
                    // Only the handlers and staticContent sections have a known item element and
                    // key in this stub. appcmd takes /+ entries for any collection that the IIS
                    // schema defines.
                    string[] item = Collections[section.Name.LocalName];
                    XElement entry = new XElement(item[0], Regex.Matches(add, @"([\w.]+)='([^']*)'").Cast<Match>()
                        .Select(m => new XAttribute(m.Groups[1].Value, m.Groups[2].Value)));
                    if (section.Elements(item[0]).Any(e => Same((string)e.Attribute(item[1]), (string)entry.Attribute(item[1]))))
                    {
                        return Fail(ERROR_ALREADY_EXISTS, "Cannot add duplicate collection entry of type '" + item[0] + "' with unique key attribute '"
                            + item[1] + "' set to '" + (string)entry.Attribute(item[1]) + "'");
                    }
                    section.Add(entry);
                }
                // The commit parameter is passed over, so every change lands in the location or
                // root element chosen above. appcmd uses /commit to choose the configuration level
                // the change is saved to.
                foreach (KeyValuePair<string, string> attribute in p.Where(a => a.Key != "section" && a.Key != "commit"))
                {
                    section.SetAttributeValue(attribute.Key, attribute.Value);
                }
                Console.WriteLine("Applied configuration changes to section \"{0}\" for \"MACHINE/WEBROOT/APPHOST{1}\"", Get(p, "section"), id == null ? "" : "/" + id);
                break;
            default:
                return Fail(ERROR_INVALID_PARAMETER, "Unknown command \"" + command + "\"");
        }
        Directory.CreateDirectory(Path.GetDirectoryName(file));
        doc.Save(file);
        return 0;
    }

    static XElement App(string path, string physicalPath)
    {
        return new XElement("application", new XAttribute("path", path),
            new XElement("virtualDirectory", new XAttribute("path", "/"), new XAttribute("physicalPath", physicalPath)));
    }

    static XElement Added(XElement parent, XElement child)
    {
        parent.Add(child);
        return child;
    }

    static string Get(Dictionary<string, string> p, string name)
    {
        string value;
        return p.TryGetValue(name, out value) ? value : "";
    }

    static bool Same(string a, string b)
    {
        return String.Equals(a, b, StringComparison.OrdinalIgnoreCase);
    }

    static void Print(IEnumerable<XElement> items)
    {
        Console.WriteLine(new XElement("appcmd", items));
    }

    static int Fail(int code, string message)
    {
        Console.WriteLine("ERROR ( message:{0}. )", message);
        return code;
    }
}
