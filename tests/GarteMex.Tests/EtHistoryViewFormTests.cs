/*
 * Tests the dialog that shows a history XML file as a tree of runs. Each test writes the file into
 * its own temporary folder and builds the form from that path. The form is driven from a Shown
 * handler, because ShowDialog blocks until the dialog closes. One test checks the tree and the
 * path returned on OK, one checks that deleting a run also rewrites the file, and one checks that
 * bad paths and bad contents throw from the constructor.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GarteMex;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GarteMex.Tests
{
    // The history dialog the add-ins' Results buttons open: New EtHistoryViewForm(file), ShowDialog(), ReturnPath on OK.
    public class EtHistoryViewFormTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets a fresh folder named with a
        /// new GUID.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "GarteMexTests_" + Guid.NewGuid().ToString("N"));

        public EtHistoryViewFormTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        string WriteHistory(string xml)
        {
            // The name is fixed, so a second call in the same test overwrites the first file.
            string file = Path.Combine(dir, "CYVOVO_History.xml");
            File.WriteAllText(file, xml);
            return file;
        }

        /// <summary>
        /// Two runs: a successful Buffer with an output, and a failed Clip whose Output and
        /// Parameters are empty.
        /// </summary>
        const string TwoRuns =
            "<root>" +
            "<Buffer Input=\"/data/roads.shp\" Input2=\"\" Output=\"/data/roads_buf.shp\" Success=\"True\" Parameters=\"10\" />" +
            "<Clip Input=\"/data/a.shp\" Input2=\"/data/b.shp\" Output=\"\" Success=\"False\" Parameters=\"\" />" +
            "</root>";

        /// <summary>
        /// Controls.Find with true searches nested controls, and Single throws unless exactly one
        /// control has the name.
        /// </summary>
        static T Find<T>(Form f, string name) where T : Control { return (T)f.Controls.Find(name, true).Single(); }

        [Fact]
        public void ListsTheRunsAndReturnsTheChosenOutput()
        {
            var form = new EtHistoryViewForm(WriteHistory(TwoRuns));
            var tree = Find<TreeView>(form, "tvHistory");
            Assert.Equal(new[] { "Buffer", "Clip" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            // The child order is Input, Input 2, Parameters, Success, Output, so index 4 below is
            // always the Output node.
            Assert.Equal(new[] { "Input: /data/a.shp", "Input 2: /data/b.shp", "Parameters: ", "Success: False", "Output: " },
                tree.Nodes[1].Nodes.Cast<TreeNode>().Select(n => n.Text));

            var add = Find<Button>(form, "bAddToMap");
            // This starts true, so the later Assert.False passes only if the handler ran and read
            // a disabled button.
            bool emptyOutputAllowed = true;
            form.Shown += (s, e) =>
            {
                tree.SelectedNode = tree.Nodes[1].Nodes[4];   // Clip's empty output: nothing to add
                emptyOutputAllowed = add.Enabled;
                tree.SelectedNode = tree.Nodes[0].Nodes[4];   // Buffer's output
                add.PerformClick();
            };
            // The click on bAddToMap is what ends the modal loop with OK, after the Buffer output
            // was selected.
            Assert.Equal(DialogResult.OK, form.ShowDialog());
            Assert.False(emptyOutputAllowed);
            Assert.Equal("/data/roads_buf.shp", form.ReturnPath);
        }

        [Fact]
        public void DeleteFromHistoryRemovesTheRunFromTheFile()
        {
            string file = WriteHistory(TwoRuns);
            var form = new EtHistoryViewForm(file);
            var tree = Find<TreeView>(form, "tvHistory");
            form.Shown += (s, e) =>
            {
                tree.SelectedNode = tree.Nodes[0];
                tree.Nodes[0].ContextMenuStrip.Items["miDeleteFromHistory"].PerformClick();
                // Without this the dialog would stay open, because deleting a run does not close
                // it.
                form.Close();
            };
            form.ShowDialog();
            Assert.Equal(new[] { "Clip" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.DoesNotContain("Buffer", File.ReadAllText(file));
        }

        [Fact]
        public void RejectsAMissingOrMalformedHistoryFile()
        {
            Assert.Throws<ArgumentException>(() => new EtHistoryViewForm(""));
            Assert.Throws<ArgumentException>(() => new EtHistoryViewForm(Path.Combine(dir, "none.xml")));
            // a run without its Success attribute, and a file that is not XML
            Assert.Throws<FormatException>(() => new EtHistoryViewForm(WriteHistory("<root><Buffer Input=\"a\" Input2=\"\" Output=\"\" Parameters=\"\" /></root>")));
            Assert.Throws<FormatException>(() => new EtHistoryViewForm(WriteHistory("not xml")));
        }
    }
}
