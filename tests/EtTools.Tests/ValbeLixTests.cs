/*
 * Exercises the ValbeLix file dialog against real data sources that OGR writes into a fresh
 * temporary folder for each test. A test builds files with Make, opens the dialog on a folder, and
 * calls Rows, which pumps the WinForms message loop until the dialog's folder read and the rows it
 * posts have settled. The tests reach private controls and tasks by reflection through Field.
 * WhenShown drives modal calls such as Save: it runs the test's steps from inside the shown dialog
 * and rethrows any failure once the dialog has closed.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Forms;
using GeoCore;
using GeoCore.Tools;
using OSGeo.OGR;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace EtTools.Tests
{
    /// <summary>The file dialog as the wizards' Input and Output buttons use it (needs a display: xvfb-run).</summary>
    public class ValbeLixTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so each test gets its own folder and
        /// never sees another test's files in its listing.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "valbelix-" + Guid.NewGuid().ToString("N"));

        public ValbeLixTests()
        {
            Directory.CreateDirectory(dir);
            // Registers the OGR drivers; Make looks drivers up by name and needs them registered.
            Ogr.RegisterAll();
        }

        /// <summary>
        /// Deletes the folder recursively, including anything the dialog wrote into it, such as a
        /// new geodatabase.
        /// </summary>
        public void Dispose() { Directory.Delete(dir, true); }

        static void AddLayer(DataSource ds, string name, wkbGeometryType type, string wkt)
        {
            // The layer has no spatial reference and no options, and it gets the single feature
            // built below.
            Layer layer = ds.CreateLayer(name, null, type, null);
            using (Feature f = new Feature(layer.GetLayerDefn()))
            {
                // The OGR binding takes the WKT by ref, so the parameter is passed as a variable.
                f.SetGeometry(Ogr.CreateGeometryFromWkt(ref wkt, null));
                layer.CreateFeature(f);
            }
        }

        static void Make(string driver, string path, params object[] layers)
        {
            // The layers argument is a flat list of (name, type, WKT) triples. The city.gpkg call
            // passes six values, so i takes 0 and 3 and writes zones and then wells. The using
            // block closes the data source before the dialog reads the files.
            using (DataSource ds = Ogr.GetDriverByName(driver).CreateDataSource(path, null))
                for (int i = 0; i < layers.Length; i += 3)
                    AddLayer(ds, (string)layers[i], (wkbGeometryType)layers[i + 1], (string)layers[i + 2]);
        }

        static T Field<T>(ValbeLix dlg, string name)
        {
            // Reads a private instance field by name. A misspelt name makes GetField return null,
            // and the call then fails with NullReferenceException.
            return (T)typeof(ValbeLix).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dlg);
        }

        /// <summary>Waits for the folder read, then for the rows it posted.</summary>
        static FileItem[] Rows(ValbeLix dlg)
        {
            Task read;
            do
            {
                // A read started later, by a Filter change or a tree selection, replaces this
                // field, so the loop checks it again at the end and waits for the newer task.
                read = Field<Task>(dlg, "ReadFolderTask");
                while (!read.IsCompleted) Application.DoEvents();
                // After the task ends, pumps for about 100 ms more (20 rounds of 5 ms) so the rows
                // it posted back to the UI thread are added before the list is read.
                for (int i = 0; i < 20; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(5); }
            } while (read != Field<Task>(dlg, "ReadFolderTask"));
            // The Tag of each list row holds its FileItem.
            return Field<ListView>(dlg, "lvFiles").Items.Cast<ListViewItem>().Select(r => (FileItem)r.Tag).ToArray();
        }

        /// <summary>
        /// Runs show (ShowDialog, Save ...) with act run once the dialog is shown (after its own Shown
        /// handler); an exception in act closes the dialog and is thrown here.
        /// </summary>
        static T WhenShown<T>(ValbeLix dlg, Action act, Func<T> show)
        {
            Exception failure = null;
            // BeginInvoke queues act behind the Shown event, so it runs after every Shown handler.
            // It first waits out the initial folder read. Setting DialogResult to Abort closes the
            // modal dialog, so show can return.
            dlg.Shown += (s, e) => dlg.BeginInvoke((Action)(() =>
            {
                try { Rows(dlg); act(); }
                catch (Exception ex) { failure = ex; dlg.DialogResult = DialogResult.Abort; }
            }));
            T result = show();
            // Rethrown only after show has returned, with the original exception kept as the inner
            // one.
            if (failure != null) throw new Exception("in the shown dialog", failure);
            return result;
        }

        [Fact]
        public void ListsLayersByWhatOgrReads_PolygonFilterKeepsPolygonLayers()
        {
            // Test data: a polygon shapefile, a GeoPackage with a multipolygon layer and a point
            // layer, a GeoJSON line layer created with unknown type, and a text file that holds no
            // layer.
            Make("ESRI Shapefile", Path.Combine(dir, "parcels.shp"), "parcels", wkbGeometryType.wkbPolygon, "POLYGON((0 0,1 0,1 1,0 0))");
            Make("GPKG", Path.Combine(dir, "city.gpkg"), "zones", wkbGeometryType.wkbMultiPolygon, "MULTIPOLYGON(((0 0,2 0,2 2,0 0)))",
                 "wells", wkbGeometryType.wkbPoint, "POINT(1 1)");
            Make("GeoJSON", Path.Combine(dir, "roads.geojson"), "roads", wkbGeometryType.wkbUnknown, "LINESTRING(0 0,5 5)");
            File.WriteAllText(Path.Combine(dir, "notes.txt"), "not a layer");

            using (ValbeLix dlg = new ValbeLix())
            {
                dlg.SetPath(dir);
                dlg.Show();
                FileItem[] rows = Rows(dlg);
                // The shapefile is listed as both .shp and .dbf, each GeoPackage layer as
                // file\layer, and notes.txt not at all. Names are sorted because the list order is
                // not asserted.
                Assert.Equal(new[] { "city.gpkg\\wells", "city.gpkg\\zones", "parcels.dbf", "parcels.shp", "roads.geojson" }, rows.Select(r => r.Name).OrderBy(n => n));
                FileItem roads = rows.Single(f => f.Name == "roads.geojson");
                // The GeoJSON layer was created as wkbUnknown, so its Polyline type must come from
                // the line geometry itself.
                Assert.Equal(GeoType.Polyline, roads.GeoItem.GeoType);
                Assert.Equal(GeoFileType.GeoJSON, roads.GeoItem.FileType);

                // A wizard's input filter for polygon layers.
                dlg.Filter = fi => fi.GeoItem.GeoType == GeoType.Polygon;
                // Setting Filter starts a new folder read, and Rows waits for it.
                rows = Rows(dlg);
                // The multipolygon layer passes as a polygon, and parcels.dbf drops out while
                // parcels.shp stays.
                Assert.Equal(new[] { "city.gpkg\\zones", "parcels.shp" }, rows.Select(r => r.Name).OrderBy(n => n));
                GeoFileItem zones = rows.Single(r => r.GeoItem.LayerName == "zones").GeoItem;
                Assert.Equal(GeoFileType.GeoPackage, zones.FileType);
                // A layer's feature name joins the file path and layer name with a backslash,
                // while a shapefile's feature name is just its path.
                Assert.Equal(Path.Combine(dir, "city.gpkg") + "\\zones", zones.FullFeatureName);
                GeoFileItem parcels = rows.Single(r => r.GeoItem.LayerName == "parcels").GeoItem;
                Assert.Equal(GeoFileType.Shapefile, parcels.FileType);
                Assert.Equal(Path.Combine(dir, "parcels.shp"), parcels.FullFeatureName);
            }
        }

        [Fact]
        public void EmptyPath_TreeSelectionStillListsTheFolder()
        {
            Make("ESRI Shapefile", Path.Combine(dir, "parcels.shp"), "parcels", wkbGeometryType.wkbPolygon, "POLYGON((0 0,1 0,1 1,0 0))");
            using (ValbeLix dlg = new ValbeLix())
            {
                // A wizard's dialog path setting on a fresh install.
                dlg.SetPath("");
                dlg.Show();
                // Waits for the read of whatever folder the empty path led to before the tree
                // moves.
                Rows(dlg);
                // Selecting through the tree alone, without the dialog's SetPath, must still start
                // a listing of the new folder.
                Field<OBRITRA.ShellTreeView>(dlg, "stvFolders").SetPath(dir);
                Assert.Contains("parcels.shp", Rows(dlg).Select(r => r.Name));
            }
        }

        [Fact]
        public void PathBoxAndCreateButtons_FollowTheFolderListed()
        {
            string gdb = Path.Combine(dir, "city.gdb");
            // The OpenFileGDB driver writes the geodatabase as a folder, so the tree can select it
            // like any directory.
            Make("OpenFileGDB", gdb, "wells", wkbGeometryType.wkbPoint, "POINT(1 1)");
            using (ValbeLix dlg = new ValbeLix())
            {
                // A wizard opens the dialog on its folder.
                dlg.SetPath(dir);
                dlg.Show();
                Rows(dlg);
                OBRITRA.ShellTreeView tree = Field<OBRITRA.ShellTreeView>(dlg, "stvFolders");
                ToolStripTextBox path = Field<ToolStripTextBox>(dlg, "tbPath");
                ToolStripButton newFolder = Field<ToolStripButton>(dlg, "tsbNewFolder");
                Assert.Equal(dir, path.Text);

                // Nothing can be created inside the geodatabase the user picks in the tree.
                tree.SetPath(gdb);
                Assert.Equal(gdb, path.Text);
                Assert.False(newFolder.Enabled);
                // Lets the geodatabase read finish before the next selection starts another read.
                Rows(dlg);

                tree.SetPath(dir);
                Assert.Equal(dir, path.Text);
                Assert.True(newFolder.Enabled);
            }
        }

        [Fact]
        public void PathTheTreeCannotOpen_TreeSelectionStillListsTheFolder()
        {
            string sub = Path.Combine(dir, "sub");
            Directory.CreateDirectory(sub);
            Make("ESRI Shapefile", Path.Combine(sub, "parcels.shp"), "parcels", wkbGeometryType.wkbPolygon, "POLYGON((0 0,1 0,1 1,0 0))");
            using (ValbeLix dlg = new ValbeLix())
            {
                dlg.SetPath(dir);
                dlg.Show();
                Rows(dlg);
                // Blanks typed into the path box, then Enter.
                dlg.SetPath("   ");
                // After blanks were entered as the path, a tree selection must still list the
                // chosen folder.
                Field<OBRITRA.ShellTreeView>(dlg, "stvFolders").SetPath(sub);
                Assert.Contains("parcels.shp", Rows(dlg).Select(r => r.Name));
            }
        }

        [Fact]
        public void Save_ReturnsThePathAWizardHandsTheEngine()
        {
            // Opens a dialog on folder, types name, clicks OK from inside the shown dialog, and
            // returns what Save gives back.
            GeoFileItem Save(string folder, string name)
            {
                using (ValbeLix dlg = new ValbeLix())
                {
                    dlg.SetPath(folder);
                    return WhenShown(dlg, () => { Field<TextBox>(dlg, "tbFileName").Text = name; Field<Button>(dlg, "OK").PerformClick(); }, dlg.Save);
                }
            }

            GeoFileItem shp = Save(dir, "out.shp");
            Assert.Equal(Path.Combine(dir, "out.shp"), shp.FullFeatureName);
            // For a shapefile the file and the feature are the same path.
            Assert.Equal(shp.FullFeatureName, shp.FullFileName);

            string gdb = Path.Combine(dir, "city.gdb");
            Make("OpenFileGDB", gdb, "wells", wkbGeometryType.wkbPoint, "POINT(1 1)");
            // A bare name saved into a geodatabase folder becomes a feature class inside it: the
            // file name is the .gdb folder and the feature name is gdb\Roads.
            GeoFileItem layer = Save(gdb, "Roads");
            Assert.Equal(GeoFileType.FileGDB, layer.FileType);
            Assert.Equal(gdb, layer.FullFileName);
            Assert.Equal(gdb + "\\Roads", layer.FullFeatureName);
        }

        [Fact]
        public void NewFileGeodatabase_IsWrittenAndListedAsGeodatabase()
        {
            using (ValbeLix dlg = new ValbeLix())
            {
                dlg.SetPath(dir);
                FileItem[] rows = null;
                // A Forms timer ticks on the UI thread, so it keeps firing inside the modal loop
                // of the name dialog and can answer it. It polls every 50 ms until that dialog is
                // open, then stops itself.
                Timer answer = new Timer { Interval = 50 };
                answer.Tick += (s, e) =>
                {
                    InputNameDialog ask = Application.OpenForms.OfType<InputNameDialog>().FirstOrDefault();
                    if (ask == null) return;
                    answer.Stop();
                    ask.Controls.OfType<TextBox>().Single().Text = "city";
                    ((Button)ask.AcceptButton).PerformClick();
                };
                WhenShown(dlg, () =>
                {
                    answer.Start();
                    // Clicking opens the name dialog, which the timer fills with "city" and
                    // accepts.
                    Field<ToolStripButton>(dlg, "tsbNewFileGdb").PerformClick();
                    // The rows are taken before Cancel closes the dialog, because the assertion
                    // runs after Save returns.
                    rows = Rows(dlg);
                    Field<Button>(dlg, "bCancel").PerformClick();
                }, dlg.Save);
                Assert.Equal(FileType.FileGdb, rows.Single(r => r.Name == "city.gdb").Type);
            }
        }

        [Fact]
        public void Cancel_ReturnsNothing()
        {
            Make("ESRI Shapefile", Path.Combine(dir, "parcels.shp"), "parcels", wkbGeometryType.wkbPolygon, "POLYGON((0 0,1 0,1 1,0 0))");
            using (ValbeLix dlg = new ValbeLix())
            {
                dlg.SetPath(dir);
                // A selected row does not count as a choice: after Cancel, Save returns null and
                // GeoFileItem stays null.
                Assert.Null(WhenShown(dlg, () => { Field<ListView>(dlg, "lvFiles").Items[0].Selected = true; Field<Button>(dlg, "bCancel").PerformClick(); }, dlg.Save));
                Assert.Null(dlg.GeoFileItem);
            }
        }
    }
}
