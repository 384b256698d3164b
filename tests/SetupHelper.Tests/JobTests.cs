/*
 * Runs SetupHelper's ExecCommand tasks end to end by invoking the assembly's entry point with
 * command-line arguments. Each test then checks the returned exit code and the files, registry
 * values and processes the task leaves behind. The static constructor creates a temporary folder
 * for this run and points the registry into it before any registry access. Every test here, and
 * the other test classes that read Dir, share that folder and that registry.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Win32;
using Xunit;

namespace SetupHelper.Tests
{
    /// <summary>
    /// The ExecCommand tasks run through Program.Main. Under Mono the registry lives in a folder of
    /// its own (MONO_REGISTRY_PATH, read on first use), so the machine's registry is not touched.
    /// </summary>
    public class JobTests
    {
        internal const string SessionManager = @"SYSTEM\CurrentControlSet\Control\Session Manager";
        /// <summary>
        /// A new GUID for each run keeps runs from sharing files or registry state.
        /// </summary>
        internal static readonly string Dir = Path.Combine(Path.GetTempPath(), "SetupHelperTests." + Guid.NewGuid().ToString("N"));

        static JobTests()
        {
            Directory.CreateDirectory(Dir);
            // This must come before the first Registry access below, because the path is read on
            // first use.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Dir, "registry"));
            // Ensures the Session Manager key exists, so the tests' OpenSubKey calls return a key;
            // Close releases the handle at once.
            Registry.LocalMachine.CreateSubKey(SessionManager).Close();
        }

        internal static int Run(params string[] args)
        {
            // Main is invoked by reflection with the argument array wrapped as its single
            // parameter; the cast expects Main to return an int exit code.
            return (int)typeof(FileHelper).Assembly.EntryPoint.Invoke(null, new object[] { args });
        }

        private static string NewFile(string name, string text)
        {
            string path = Path.Combine(Dir, name);
            File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void CopyFileCopiesAndKeepsAnExistingTargetUnlessTold()
        {
            string src = NewFile("copy.src", "new");
            string dst = Path.Combine(Dir, "copy.dst");
            // With no fourth argument the target, which is absent here, is created.
            Assert.Equal(0, Run("ExecCommand", "CopyFile", src, dst));
            Assert.Equal("new", File.ReadAllText(dst));

            File.WriteAllText(dst, "old");
            // Lowercase names also work, so command and task names are matched regardless of case;
            // "false" leaves the existing target untouched yet still returns 0.
            Assert.Equal(0, Run("execcommand", "copyfile", src, dst, "false"));
            Assert.Equal("old", File.ReadAllText(dst));
            Assert.Equal(0, Run("ExecCommand", "CopyFile", src, dst, "true"));
            Assert.Equal("new", File.ReadAllText(dst));
        }

        [Fact]
        public void LockedTargetIsQueuedForRestartAndCheckPendingFileOprSeesIt()
        {
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(SessionManager, true))
            {
                // Passing false makes the delete quiet when the value is absent, so the first
                // check starts with nothing pending and returns 0.
                key.DeleteValue("PendingFileRenameOperations", false);
            }
            Assert.Equal(0, Run("ExecCommand", "CheckPendingFileOpr"));

            string src = NewFile("locked.src", "new");
            string dst = NewFile("locked.dst", "old");
            // FileShare.None holds the target exclusively, so the copy cannot replace it and
            // returns 1 instead.
            using (new FileStream(dst, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
            {
                Assert.Equal(1, Run("ExecCommand", "CopyFile", src, dst, "true"));
            }
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(SessionManager))
            {
                // Source and target are stored as one pair with the \??\ prefix, and the target is
                // also marked with a leading !.
                Assert.Equal(new[] { @"\??\" + src, @"!\??\" + dst }, (string[])key.GetValue("PendingFileRenameOperations"));
            }
            Assert.Equal(1, Run("ExecCommand", "CheckPendingFileOpr"));
        }

        [Fact]
        public void KillProcessEndsEveryProcessOfThatName()
        {
            string exe = Path.Combine(Dir, "shkilltest");
            // A copy of sleep under a unique name ensures that only this process matches; the Unix
            // paths and chmod tie the test to a Unix host.
            File.Copy("/bin/sleep", exe);
            Process.Start("chmod", "+x " + exe).WaitForExit();
            Process proc = Process.Start(exe, "60");
            Assert.Equal(0, Run("ExecCommand", "KillProcess", "shkilltest"));
            // This is true only if the process ended within five seconds, long before its
            // 60-second sleep would finish.
            Assert.True(proc.WaitForExit(5000));
        }

        [Fact]
        public void GetLocalizedAccountNamesWritesTheIniFile()
        {
            string file = Path.Combine(Dir, "accounts.ini");
            Assert.Equal(0, Run("ExecCommand", "GetLocalizedAccountNames", file));
            Assert.Equal(new[] { "[AccountName]", "EVERYONE=Everyone", @"SYSTEM=NT AUTHORITY\SYSTEM", @"NETWORK_SERVICE=NT AUTHORITY\NETWORK SERVICE" },
                File.ReadAllLines(file));
        }

        [Fact]
        public void ConvertPortalLocFileWritesUtf8AndFailsWithoutItsArguments()
        {
            string src = Path.Combine(Dir, "loc.src");
            string dst = Path.Combine(Dir, "loc.dst");
            // The input is UTF-16 with a byte-order mark, so the conversion has to decode it
            // rather than copy bytes.
            File.WriteAllText(src, "Größe=Size", Encoding.Unicode);
            Assert.Equal(0, Run("ExecCommand", "ConvertPortalLocFile", src, dst));
            byte[] expected = Encoding.UTF8.GetPreamble();
            // The preamble is 3 bytes, and ö and ß take two bytes each, so the 10 characters
            // become 12 bytes and the array holds 15.
            Array.Resize(ref expected, 3 + Encoding.UTF8.GetByteCount("Größe=Size"));
            // Encodes all 10 characters into the array, starting after the 3-byte preamble.
            Encoding.UTF8.GetBytes("Größe=Size", 0, 10, expected, 3);
            Assert.Equal(expected, File.ReadAllBytes(dst));

            // A missing target argument gives -1, and a missing source file gives -2.
            Assert.Equal(-1, Run("ExecCommand", "ConvertPortalLocFile", src));
            Assert.Equal(-2, Run("ExecCommand", "ConvertPortalLocFile", src + ".missing", dst));
        }
    }
}
