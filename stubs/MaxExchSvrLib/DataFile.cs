// Part of the stand-in for the synchronization server (see MaxExchSvr.cs): the server's own store,
// here a plain text file. Its path is the environment variable MAXEXCHSVR_DATA, else
// MaxExchSvrData.txt beside this assembly. Format (sample-data.txt):
//   # comment             blank lines and lines starting with # are kept as they are
//   [section]             [server] [users] [logging] [email] [timing] [abmaint] [ftp] [http],
//                         and one [addressbook <name>] per address book
//   key=value             one setting; a key may repeat for list rows (site=, connected=, ...),
//                         whose fields are separated by |; flags are 1 or 0
// Every change is written back to the file at once.
namespace MaxExchSvrLib
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;

    internal static class DataFile
    {
        internal const string AddressBookPrefix = "addressbook ";

        private static readonly object Gate = new object();
        private static List<string> lines;

        private static string FilePath
        {
            get
            {
                string path = Environment.GetEnvironmentVariable("MAXEXCHSVR_DATA");
                return string.IsNullOrEmpty(path)
                    ? Path.Combine(Path.GetDirectoryName(typeof(DataFile).Assembly.Location), "MaxExchSvrData.txt")
                    : path;
            }
        }

        private static List<string> Lines
        {
            get { return lines ?? (lines = File.Exists(FilePath) ? File.ReadAllLines(FilePath).ToList() : new List<string>()); }
        }

        /// <summary>Indexes of the key's lines in the section, in file order; end is where a new line of the section goes (-1: no section).</summary>
        private static List<int> Find(string section, string key, out int end)
        {
            var found = new List<int>();
            string current = null;
            end = -1;
            for (int i = 0; i < Lines.Count; i++)
            {
                string line = Lines[i].Trim();
                if (line.StartsWith("["))
                {
                    current = line.Trim('[', ']').Trim();
                }
                else if (string.Equals(current, section, StringComparison.OrdinalIgnoreCase))
                {
                    if (line.Length > 0 && !line.StartsWith("#")) end = i + 1;
                    int eq = line.IndexOf('=');
                    if (eq > 0 && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase)) found.Add(i);
                }
                if (line.StartsWith("[") && string.Equals(current, section, StringComparison.OrdinalIgnoreCase)) end = i + 1;
            }
            return found;
        }

        private static string ValueOf(string line)
        {
            return line.Substring(line.IndexOf('=') + 1).Trim();
        }

        internal static string Get(string section, string key, string def = "")
        {
            lock (Gate)
            {
                int end;
                List<int> found = Find(section, key, out end);
                return found.Count > 0 ? ValueOf(Lines[found[0]]) : def;
            }
        }

        internal static int GetInt(string section, string key, int def = 0)
        {
            int value;
            return int.TryParse(Get(section, key), out value) ? value : def;
        }

        internal static bool GetBool(string section, string key)
        {
            return GetInt(section, key) != 0;
        }

        /// <summary>The rows of a repeated key, each split at |.</summary>
        internal static List<string[]> Rows(string section, string key)
        {
            lock (Gate)
            {
                int end;
                return Find(section, key, out end).Select(i => ValueOf(Lines[i]).Split('|').Select(f => f.Trim()).ToArray()).ToList();
            }
        }

        internal static IEnumerable<string> Sections(string prefix)
        {
            lock (Gate)
            {
                return Lines.Select(l => l.Trim()).Where(l => l.StartsWith("["))
                    .Select(l => l.Trim('[', ']').Trim())
                    .Where(s => s.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                    .Select(s => s.Substring(prefix.Length).Trim()).ToList();
            }
        }

        /// <summary>Replaces the index-th row of a repeated key.</summary>
        internal static void SetRow(string section, string key, int index, string value)
        {
            lock (Gate)
            {
                int end;
                Lines[Find(section, key, out end)[index]] = key + "=" + value;
                File.WriteAllLines(FilePath, Lines);
            }
        }

        internal static void Set(string section, string key, object value)
        {
            string text = value is bool ? ((bool)value ? "1" : "0") : Convert.ToString(value);
            lock (Gate)
            {
                int end;
                List<int> found = Find(section, key, out end);
                if (found.Count > 0)
                {
                    Lines[found[0]] = key + "=" + text;
                }
                else
                {
                    if (end < 0)
                    {
                        Lines.Add("[" + section + "]");
                        end = Lines.Count;
                    }
                    Lines.Insert(end, key + "=" + text);
                }
                File.WriteAllLines(FilePath, Lines);
            }
        }
    }
}
