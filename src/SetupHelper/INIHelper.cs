using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;

namespace SetupHelper
{
    /// <summary>
    /// INI files of the wizard pages, read and written in managed code with the rules of the
    /// Windows profile functions: section and key names ignore case, a missing file, section or key
    /// reads as "", and writing creates what is missing.
    /// </summary>
    internal static class INIHelper
    {
        /// <summary>
        /// Each page keeps its parameters in "&lt;page id&gt;.ini" in the folder of this executable,
        /// next to Results.ini, e.g. MaxConfigureVirtualApps.ini.
        /// </summary>
        internal static string GetIniFile(Program.WizardPageId pageId)
        {
            return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), pageId.ToString() + ".ini");
        }

        internal static string ReadValue(string iniFile, string section, string key)
        {
            if (File.Exists(iniFile))
            {
                string[] lines = File.ReadAllLines(iniFile);
                int index = FindKey(lines, FindSection(lines, section), key);
                if (index >= 0)
                {
                    return lines[index].Substring(lines[index].IndexOf('=') + 1).Trim();
                }
            }
            return "";
        }

        internal static void WriteValue(string iniFile, string section, string key, string value)
        {
            List<string> lines = new List<string>();
            if (File.Exists(iniFile))
            {
                lines.AddRange(File.ReadAllLines(iniFile));
            }
            string entry = key + "=" + value;
            int sectionIndex = FindSection(lines.ToArray(), section);
            if (sectionIndex < 0)
            {
                lines.Add("[" + section + "]");
                lines.Add(entry);
            }
            else
            {
                int index = FindKey(lines.ToArray(), sectionIndex, key);
                if (index >= 0)
                {
                    lines[index] = entry;
                }
                else
                {
                    // After the last non-empty line of the section.
                    int insertAt = sectionIndex + 1;
                    for (int i = sectionIndex + 1; i < lines.Count && !lines[i].TrimStart().StartsWith("["); i++)
                    {
                        if (lines[i].Trim().Length > 0)
                        {
                            insertAt = i + 1;
                        }
                    }
                    lines.Insert(insertAt, entry);
                }
            }
            File.WriteAllLines(iniFile, lines.ToArray(), Encoding.Unicode);
        }

        private static int FindSection(string[] lines, string section)
        {
            for (int i = 0; i < lines.Length; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("[") && line.EndsWith("]") &&
                    string.Compare(line.Substring(1, line.Length - 2).Trim(), section, true) == 0)
                {
                    return i;
                }
            }
            return -1;
        }

        private static int FindKey(string[] lines, int sectionIndex, string key)
        {
            if (sectionIndex >= 0)
            {
                for (int i = sectionIndex + 1; i < lines.Length && !lines[i].TrimStart().StartsWith("["); i++)
                {
                    int eq = lines[i].IndexOf('=');
                    if (eq > 0 && string.Compare(lines[i].Substring(0, eq).Trim(), key, true) == 0)
                    {
                        return i;
                    }
                }
            }
            return -1;
        }
    }
}
