/*
 * Tests the static ETLogs helpers, which keep a settings file holding a TempPath line and a log
 * file named VelriVan.log in that folder. Each test points XDG_DATA_HOME at its own folder, so the
 * settings file lands under a per-test path that Dispose restores and deletes. Calls that might
 * show a message box run through CloseMessageBox, which closes any box and returns its text. The
 * tests cover writing entries, replacing a setting that names a missing folder, reading and
 * clearing the log, failing to write, and cutting a path back to its temp folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ralleTra.Tests
{
    // ETLogs keeps its settings in LocalApplicationData (Mono: $XDG_DATA_HOME), which each test points at a folder of its own.
    public class ETLogsTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "ralleTraTests_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Saved so that Dispose can put the variable back for whatever runs next.
        /// </summary>
        readonly string oldDataHome = Environment.GetEnvironmentVariable("XDG_DATA_HOME");
        readonly string cfg;
        // the user's temp folder (/tmp here) with the ET_Temp folder the code makes under it
        static readonly string etTemp = Path.Combine(Path.GetTempPath(), "ET_Temp");

        public ETLogsTests()
        {
            Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(dir, "share"));
            // This is where ETLogs is expected to read and write its settings once XDG_DATA_HOME
            // is redirected.
            cfg = Path.Combine(dir, "share", "ETSpatialTechniques", "VelriVan", "CYVOVO_data.cfg");
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", oldDataHome);
            Directory.Delete(dir, true);
        }

        void SetTempPath(string lines)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(cfg));
            File.WriteAllText(cfg, lines);
        }

        static string[] ReadLog()
        {
            string log = null;
            Assert.True(ETLogs.ETO_ReadLog(ref log));
            // The log is split on CRLF and its first piece is dropped, so a test counts only the
            // lines after it.
            return log.Split(new[] { "\r\n" }, StringSplitOptions.None).Skip(1).ToArray();
        }

        // Runs act and closes the message box it shows, returning the box's text (null when none showed), so that a
        // failing call ends the test instead of waiting on its message.
        static string CloseMessageBox(Action act)
        {
            string text = null;
            // A Windows Forms timer ticks on the UI thread; the message box's own modal loop pumps
            // messages, so Tick still fires while act is blocked on the box.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    // The box is found by its type name. Its text is read by joining every private
                    // string field with "|", so callers only check that the text contains the
                    // message.
                    if (!f.GetType().Name.Contains("MessageBox")) continue;
                    text = string.Join("|", f.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
                        .Where(x => x.FieldType == typeof(string)).Select(x => x.GetValue(f)));
                    timer.Stop();
                    f.Close();
                }
            };
            timer.Start();
            try { act(); }
            finally { timer.Dispose(); }
            return text;
        }

        [Fact]
        public void WritesTheEntryToVelriVanLogUnderTheTempFolderET_Temp()
        {
            string msg = "entry " + Guid.NewGuid().ToString("N"), func = "Buffer";
            string dated = msg + " again";
            Assert.Null(CloseMessageBox(() =>
            {
                Assert.True(ETLogs.ETO_WriteLogEntry(ref msg, ref func));
                Assert.True(ETLogs.ETO_WriteLogEntry(ref dated, ref func, true));
            }));

            string[] lines = File.ReadAllLines(Path.Combine(etTemp, "VelriVan.log"));
            // A plain entry is the message, two spaces, and the function name. The third argument
            // true adds "  Date: " and a timestamp.
            Assert.Equal(msg + "  Buffer", lines[lines.Length - 2]);
            Assert.StartsWith(dated + "  Buffer  Date: ", lines[lines.Length - 1]);
            // Writing an entry also records the resolved temp folder in the settings file.
            Assert.Contains("TempPath=" + etTemp, File.ReadAllLines(cfg));
        }

        [Fact]
        public void ASettingNamingAMissingFolderIsResolvedAgainAndOtherSettingsKept()
        {
            // The "gone" folder is never created, so the stored TempPath must be resolved again.
            SetTempPath("Other=1\nTempPath=" + Path.Combine(dir, "gone") + "\n");
            string temp = null;
            Assert.Null(CloseMessageBox(() => temp = ETLogs.ET_GetTempPath()));
            Assert.Equal(etTemp, temp);
            // The lines are sorted because only their presence is checked, not their order.
            // Other=1 must survive the rewrite.
            Assert.Equal(new[] { "Other=1", "TempPath=" + etTemp }, File.ReadAllLines(cfg).OrderBy(l => l));
        }

        [Fact]
        public void ReadsAndClearsTheLogInTheFolderTheSettingNames()
        {
            // dir exists, so the log goes to dir/VelriVan.log.
            SetTempPath("TempPath=" + dir + "\n");
            string log = "unchanged", msg = "first", func = "Clip";
            // With no log file yet, ReadLog returns false and leaves the ref argument as it was.
            Assert.False(ETLogs.ETO_ReadLog(ref log));
            Assert.Equal("unchanged", log);

            Assert.Null(CloseMessageBox(() => Assert.True(ETLogs.ETO_WriteLogEntry(ref msg, ref func))));
            string[] lines = ReadLog();
            Assert.Equal(3, lines.Length);
            Assert.StartsWith("Begin log  Date: ", lines[0]);
            Assert.Equal("first  Clip", lines[2]);

            Assert.Null(CloseMessageBox(() => Assert.True(ETLogs.ETO_ClearLog())));
            // Clearing keeps two lines, which drops the entry written above.
            Assert.Equal(2, ReadLog().Length);
        }

        [Fact]
        public void ALogThatCannotBeWrittenSaysSoAndReturnsFalse()
        {
            SetTempPath("TempPath=" + dir + "\n");
            // A directory with the log's name makes the write fail, and that raises the error box
            // checked below.
            Directory.CreateDirectory(Path.Combine(dir, "VelriVan.log"));
            string msg = "m", func = "f";
            bool ok = true;
            string shown = CloseMessageBox(() => ok = ETLogs.ETO_WriteLogEntry(ref msg, ref func));
            Assert.False(ok);
            Assert.Contains("Error trying to write to log file!!!", shown);
        }

        [Fact]
        public void TheTempFolderIsThePathCutAfterItsFirstTempSegment()
        {
            // "/home/u/AppData/Local/Temp/2" loses its trailing "/2", "/tmp" comes back as is, and
            // a path with no temp segment gives "".
            Assert.Equal("/home/u/AppData/Local/Temp", ETLogs.ET_GetTrueWinTemp("/home/u/AppData/Local/Temp/2"));
            Assert.Equal("/tmp", ETLogs.ET_GetTrueWinTemp("/tmp"));
            Assert.Equal("", ETLogs.ET_GetTrueWinTemp("/var/lib/u"));
        }
    }
}
