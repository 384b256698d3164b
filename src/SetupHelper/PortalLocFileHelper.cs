using System;
using System.Diagnostics;
using System.IO;
using System.Text;

namespace SetupHelper
{
    internal static class PortalLocFileHelper
    {
        /// <summary>
        /// Converts a localization file of the web portal to UTF-8 (with byte order mark), the
        /// encoding the web applications read. The source's encoding is taken from its byte order
        /// mark, else the system's ANSI code page. Returns 0 on success, -2 when the source does not
        /// exist, -3 when it cannot be read or the destination cannot be written.
        /// </summary>
        internal static int Convert(string srcFile, string dstFile)
        {
            if (!File.Exists(srcFile))
            {
                Log.LogEntry(string.Format("PortalLocFileHelper.Convert: source file \"{0}\" does not exist.", srcFile), EventLogEntryType.Error);
                return -2;
            }
            try
            {
                string text;
                using (StreamReader reader = new StreamReader(srcFile, Encoding.Default, true))
                {
                    text = reader.ReadToEnd();
                }
                File.WriteAllText(dstFile, text, Encoding.UTF8);
            }
            catch (Exception ex)
            {
                Log.LogEntry(ex);
                return -3;
            }
            Log.LogEntry(string.Format("PortalLocFileHelper.Convert: \"{0}\" converted to \"{1}\".", srcFile, dstFile), EventLogEntryType.Information);
            return 0;
        }
    }
}
