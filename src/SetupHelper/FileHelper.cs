using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.Win32;

namespace SetupHelper
{
    /// <summary>
    /// Copies files for the installer. When the target is locked, it queues the copy for the next
    /// restart and returns 1 instead of failing.
    /// </summary>
    public class FileHelper
    {
        // result type: 0 overwrite existing file; 1 copy on next system boot

        /// <summary>
        /// Copy file and overwrite existing one if necessary
        /// </summary>
        /// <param name="srcFile">Full path of source file</param>
        /// <param name="targetFile">Full path of target file</param>
        /// <param name="overwrite">If the source file should overwrite the existing one on the target</param>
        /// <returns>Error code, 0 means successfully, othe value mean error, please check troubleshooting log for more info</returns>
        public static int CopyFile(string srcFile, string targetFile, bool overwrite)
        {
            // If file exists and overwrite is false, return without error
            if (File.Exists(targetFile) && !overwrite)
                return 0;

            // Clear the read-only flag of an existing target file
            if (File.Exists(targetFile))
            {
                // A read-only target would make File.Copy throw UnauthorizedAccessException even
                // with overwrite set.
                FileInfo fi = new FileInfo(targetFile);
                if ((fi.Attributes & FileAttributes.ReadOnly) != 0)
                {
                    // XOR clears the flag here because it runs only when the flag is set.
                    fi.Attributes ^= FileAttributes.ReadOnly;
                }
            }
            int result = 0;

            try
            {
                // Reaching here with an existing target means overwrite is true, because the early
                // return handled the other case.
                File.Copy(srcFile, targetFile, overwrite);
            }
            catch (UnauthorizedAccessException e)
            {
                Log.LogEntry(e);
                result = -1;
            }
            catch (ArgumentNullException e)
            {
                Log.LogEntry(e);
                result = -2;
            }
            catch (ArgumentException e)
            {
                Log.LogEntry(e);
                result = -3;
            }
            catch (PathTooLongException e)
            {
                Log.LogEntry(e);
                result = -4;
            }
            catch (DirectoryNotFoundException e)
            {
                Log.LogEntry(e);
                // Missing directory shares code -4 with a too-long path.
                result = -4;
            }
            catch (FileNotFoundException e)
            {
                Log.LogEntry(e);
                result = -6;
            }
            catch (IOException e)
            {
                // Placed after the more specific IO exceptions (path, directory, file not found),
                // so those never reach the reboot fallback.
                Log.LogEntry(e);
                // Make the copy a pending file operation that is carried out at the next reboot
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Control\Session Manager", true);

                if (key != null)
                {
                    List<string> pendingFileRenameOps = new List<string>();
                    // Existing entries are kept and the new pair is appended, so other pending
                    // operations still run at boot.
                    string[] curValue = key.GetValue("PendingFileRenameOperations") as string[];
                    if (curValue != null)
                    {
                        pendingFileRenameOps.AddRange(curValue);
                    }
                    // In format  \??\SourceFile strings.
                    pendingFileRenameOps.Add(string.Format(@"\??\{0}", srcFile));

                    // Target entry follows the source entry
                    pendingFileRenameOps.Add(string.Format(@"!\??\{0}", targetFile));
                    // Must be written as REG_MULTI_SZ. Writing it as another type would drop the
                    // pairs from boot processing.
                    key.SetValue("PendingFileRenameOperations", pendingFileRenameOps.ToArray(), RegistryValueKind.MultiString);
                    key.Close();
                }
                // 1 means the copy is only scheduled. It is also returned when the key could not
                // be opened and nothing was queued.
                result = 1;
            }
            catch (NotSupportedException e)
            {
                Log.LogEntry(e);
                result = -7;
            }

            return result;
        }
    }
}
