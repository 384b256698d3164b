// Part of the Windows host stand-ins (stubs/WinHost, stubs/SqlSetup): where the stand-in host keeps its
// state. Every file lives in the folder WINHOST_DIR names (default: <temp>/winhost):
//   services.txt      the service control manager's services, one "name=Running|Stopped" a line
//   reportserver.ini  the report server WMI provider: one [instance] section of settings each
//   setup.log         the arguments every run of the SQL Server setup stand-in was given
using System;
using System.Collections.Generic;
using System.IO;

namespace SetupHelper
{
    internal static class HostFiles
    {
        internal static string Dir
        {
            get
            {
                string dir = System.Environment.GetEnvironmentVariable("WINHOST_DIR");
                if (string.IsNullOrEmpty(dir))
                {
                    dir = Path.Combine(Path.GetTempPath(), "winhost");
                }
                Directory.CreateDirectory(dir);
                return dir;
            }
        }

        internal static string PathOf(string name)
        {
            return Path.Combine(Dir, name);
        }

        /// <summary>The "key=value" lines of one [section] ("" = lines before any section); keys ignore case.</summary>
        internal static Dictionary<string, string> Read(string file, string section)
        {
            Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string current = "";
            foreach (string raw in File.Exists(PathOf(file)) ? File.ReadAllLines(PathOf(file)) : new string[0])
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = line.Substring(1, line.Length - 2);
                }
                else if (line.IndexOf('=') > 0 && string.Compare(current, section, true) == 0)
                {
                    values[line.Substring(0, line.IndexOf('=')).Trim()] = line.Substring(line.IndexOf('=') + 1).Trim();
                }
            }
            return values;
        }

        internal static List<string> Sections(string file)
        {
            List<string> sections = new List<string>();
            foreach (string raw in File.Exists(PathOf(file)) ? File.ReadAllLines(PathOf(file)) : new string[0])
            {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    sections.Add(line.Substring(1, line.Length - 2));
                }
            }
            return sections;
        }

        /// <summary>Sets key=value in [section], adding what is missing.</summary>
        internal static void Write(string file, string section, string key, string value)
        {
            List<string> lines = new List<string>(File.Exists(PathOf(file)) ? File.ReadAllLines(PathOf(file)) : new string[0]);
            string current = "";
            int insertAt = section == "" ? 0 : -1;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    current = line.Substring(1, line.Length - 2);
                    if (string.Compare(current, section, true) == 0)
                    {
                        insertAt = i + 1;
                    }
                }
                else if (string.Compare(current, section, true) == 0 && line.IndexOf('=') > 0 &&
                         string.Compare(line.Substring(0, line.IndexOf('=')).Trim(), key, true) == 0)
                {
                    lines[i] = key + "=" + value;
                    File.WriteAllLines(PathOf(file), lines.ToArray());
                    return;
                }
            }
            if (insertAt < 0)
            {
                lines.Add("[" + section + "]");
                insertAt = lines.Count;
            }
            lines.Insert(insertAt, key + "=" + value);
            File.WriteAllLines(PathOf(file), lines.ToArray());
        }
    }
}
