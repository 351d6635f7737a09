/*
 * Shows a modal dialog for picking a geographic layer to open, or a folder, file geodatabase and
 * name to save to, with a shell folder tree on the left driving a list view on the right. Each
 * folder change cancels and waits for the previous read, types the folder itself at once, then
 * lists its subfolders and matching files on a background task that posts rows to the UI thread
 * with BeginInvoke. Folders are typed by marker files as ESRI grids, TINs or file geodatabases,
 * and files by shapefile header, by OGR layer geometry, or as tables and rasters. File
 * geodatabases are opened through OGR to list their layers. The static LastFolder carries the
 * accepted folder to the next dialog, and OpenTable, Save and SaveToWorkplace set their modes
 * before ShowDialog and read the result afterwards.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using OSGeo.OGR;

using Shell;
using ShapeFile = ET.ShapeFile;

namespace GeoCore.Tools
{
    /// <summary>
    /// Dialog form. Callers set a mode through OpenTable, Save or SaveToWorkplace, or call
    /// ShowDialog directly and read GeoFileItem or SelectedItems once it returns OK.
    /// </summary>
    public class ValbeLix : Form
    {
        /// <summary>
        /// Static, so it is shared by every dialog instance: CloseOK stores the accepted folder,
        /// and the constructor opens the next dialog there.
        /// </summary>
        private static string LastFolder;

        /// <summary>
        /// Marker names start with the directory separator so they can be appended to a folder
        /// path: folder + EsriDataFile marks an ESRI grid, folder + EsriTinDataFile a TIN, and
        /// folder + EsriFileGdb a file geodatabase, in InitFileItemForFolder and EnterListViewItem.
        /// </summary>
        public static readonly string EsriDataFile = Path.DirectorySeparatorChar + "w001001.adf";
        public static readonly string EsriFileGdb = Path.DirectorySeparatorChar + "gdb";
        public static readonly string EsriTinDataFile = Path.DirectorySeparatorChar + "tedg.adf";
        //-------------------------------------------------------------------------------
        #region Properties
        public FileItem CurrentFolderItem { get; private set; }
        /// <summary>
        /// Copy of cbFileType.SelectedIndex, kept by cbFileType_SelectedIndexChanged. It indexes
        /// SupportedFileTypes.Array, and CheckExtension and FilterFolder read this int on the
        /// worker thread instead of the combo.
        /// </summary>
        private int FileTypeSelectedIndex { get; set; }


        /// <summary>
        /// First selected row's item, kept by lvFiles_SelectedIndexChanged to fill the file name
        /// box; null when nothing is selected.
        /// </summary>
        private FileItem SelectedFileItem;
        private System.Predicate<FileItem> filter;

        /// <summary>
        /// The setter stores a changed predicate. On every set it hides the file type combo when a
        /// predicate is present (and shows it when null), resets the combo to the all-supported
        /// entry, and re-reads the current folder while the dialog is visible. The predicate
        /// applies to file and layer rows only; subfolder rows of a plain folder never pass through
        /// it.
        /// </summary>
        public System.Predicate<FileItem> Filter { get { return filter; } set { if (filter != value) filter = value; SetFilterVisibility(filter == null); if (Visible) { ReadFolderForItem(stvFolders.SelectedShellItem); } } }  // filter function

        /// <summary>
        /// When set, a PolygonZ shapefile whose first shape has exactly 4 points is typed as a
        /// surface instead of a polygon; see GetGeoType.
        /// </summary>
        public bool RecognizeSurfaces { get; set; }
        /// <summary>
        /// Set by Save. It enables the name checks and the overwrite prompt in EnterListViewItem,
        /// keeps table layers listed inside file geodatabases, and makes CloseOK remember the
        /// current folder.
        /// </summary>
        bool InSaveMode { get; set; }
        /// <summary>
        /// Set by SaveToWorkplace. Files are not listed, ESRI grid and TIN folders are skipped, a
        /// file geodatabase's layers are not read, and OK on a folder or geodatabase row accepts
        /// that row instead of opening it.
        /// </summary>
        bool WorkplaceOnly { get; set; }
        /// <summary>
        /// Set by OpenTable. .DBF files pass CheckExtension whatever file type is chosen, and
        /// layers without geometry stay listed inside a file geodatabase.
        /// </summary>
        bool TableOnly { get; set; }


        /// <summary>
        /// GeoItem of the first selected row, or null when none is selected. ValbeLix_FormClosed
        /// clears the selection on cancel, so after a cancelled dialog this returns null.
        /// </summary>
        public GeoFileItem GeoFileItem
        {
            get
            {
                if (lvFiles.SelectedItems.Count > 0)
                {
                    ListViewItem li = lvFiles.SelectedItems[0];
                    FileItem fi = (FileItem)li.Tag;
                    return fi.GeoItem;
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// One GeoItem per selected row, in the list's selection order, and empty when nothing is
        /// selected; it holds more than one item only when MultiSelect is on.
        /// </summary>
        public GeoFileItem[] SelectedItems
        {
            get
            {
                GeoFileItem[] gfis = new GeoFileItem[lvFiles.SelectedItems.Count];
                for (int i = 0; i < gfis.Length; i++)
                {
                    FileItem fi  = (FileItem)lvFiles.SelectedItems[i].Tag;
                    gfis[i] = fi.GeoItem;
                }
                return gfis;
            }
        }

        public bool MultiSelect { get { return lvFiles.MultiSelect; } set { lvFiles.MultiSelect = value; } }
        #endregion
        //-------------------------------------------------------------------------------
        private FileListViewSorter FileListViewSorter = new FileListViewSorter();
        //-------------------------------------------------------------------------------
        public ValbeLix()
        {
            InitializeComponent();
            // Under Mono the finalizer of a tool strip control host disposes its control, which lays
            // the tool strip out again with images that may be finalized already and throws on the
            // finalizer thread. The hosts are disposed with the form instead.
            GC.SuppressFinalize(tbPath);
            GC.SuppressFinalize(cbFileType);
            ShowInTaskbar = false;
            // The shell icons are appended to ilSmall and ilLarge before ResizeIcons copies
            // ilSmall, so the padded small list holds them too. Swapping these two calls would
            // leave the shell icons out of it.
            GetShellSystemIcons();
            ResizeIcons();
            InSaveMode = false;
            WorkplaceOnly = false;
            MultiSelect = false;
            TableOnly = false;
            RecognizeSurfaces = false;

            // Registers the OGR drivers once per process. ReadOgrLayers, OpenFileGdbDataset and
            // tsbNewFileGdb_Click open files or look up drivers by name, and would find none
            // without registration.
            if (Ogr.GetDriverCount() == 0) Ogr.RegisterAll();


            // The tree hides .ZIP entries, and ReadFolderForItemTaskAction skips them in the list
            // as well.
            stvFolders.Filter = (Shell.ShellItem si) => { return System.IO.Path.GetExtension(si.GetPath()).ToUpper() != ".ZIP"; };
            // Just to improve the visuals
            lvFiles.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(lvFiles, true, null);
            // Creates the window handle now, because the BeginInvoke calls a read makes need a
            // handle. Setting cbFileType.SelectedIndex below may already start such a read before
            // the dialog is shown.
            CreateHandle();
            cbFileType.Items.Clear();
            // One entry per SupportedFileTypes.Array element, shown as "name (mask)", so combo
            // indexes equal the array indexes that CheckExtension uses.
            cbFileType.Items.AddRange(SupportedFileTypes.Array.Select(item => $"{item.UserName} ({item.Mask})").ToArray());
            // Selecting the last entry raises SelectedIndexChanged, which stores
            // FileTypeSelectedIndex and reads the tree's current folder.
            cbFileType.SelectedIndex = cbFileType.Items.Count - 1;

            // Reopens the folder accepted by the last dialog. The dialog is not visible yet, so
            // SetPath only moves the tree, and OpenLayerDialog_Shown does the read.
            if (!string.IsNullOrEmpty(LastFolder)) SetPath(LastFolder);

        }
        //-------------------------------------------------------------------------------
        #region Private methods & events
        private void ResizeIcons()
        {
            // Builds a 20 x 20 copy of the small images, each drawn at (2, 2). ilSmall has no size
            // set and so uses the ImageList default of 16 x 16, which gives each image a 2-pixel
            // margin on every side while keeping the same indexes as in ilSmall.
            ImageList smallimages = new ImageList();
            smallimages.ColorDepth = ColorDepth.Depth32Bit;
            smallimages.ImageSize = new Size(20, 20);
            foreach (Image image in ilSmall.Images)
            {
                Bitmap bitmap = new Bitmap(20, 20);
                Graphics g = Graphics.FromImage(bitmap);
                g.DrawImage(image, 2, 2);
                smallimages.Images.Add(bitmap);
            }
            
            // Only the small list is replaced; large icons still come straight from ilLarge.
            lvFiles.SmallImageList = smallimages;
            lvFiles.FullRowSelect = true;

            // The sorter is attached here. ReadFolderForItem detaches it while rows arrive, and
            // its continuation puts it back.
            lvFiles.ListViewItemSorter = this.FileListViewSorter;
        }
        /// <summary>
        /// Appends four shell icons from SHGetFileInfo after the designer's images: two to ilSmall
        /// (queried with the small-icon flag) and two to ilLarge. Their indexes therefore follow
        /// the designer's in the order of these calls. One SHFILEINFO struct is reused, and its
        /// marshalled size is passed with every call.
        /// </summary>
        private void GetShellSystemIcons()
        {
            Shell.ShellApi.SHFILEINFO fileInfo = new Shell.ShellApi.SHFILEINFO();
            uint fileInfoCbfile = (uint)System.Runtime.InteropServices.Marshal.SizeOf(fileInfo.GetType());

            Icon icon;
            var flags =Shell.ShellApi.SHGFI.SHGFI_ICON | Shell.ShellApi.SHGFI.SHGFI_SMALLICON;
            Shell.ShellApi.SHGetFileInfo("", 16, ref fileInfo, fileInfoCbfile, (uint)flags);
            icon = Icon.FromHandle(fileInfo.hIcon);
            ilSmall.Images.Add(icon);
            icon.Dispose();

            flags = Shell.ShellApi.SHGFI.SHGFI_ICON;
            Shell.ShellApi.SHGetFileInfo("", 16, ref fileInfo, fileInfoCbfile, (uint)flags);
            icon = Icon.FromHandle(fileInfo.hIcon);
            ilLarge.Images.Add(icon);
            icon.Dispose();


            // SHGFI_USEFILEATTRIBUTES makes the shell answer from the name and attribute arguments
            // without looking at the disk, so the name need not exist.
            flags = Shell.ShellApi.SHGFI.SHGFI_ICON | Shell.ShellApi.SHGFI.SHGFI_SMALLICON | Shell.ShellApi.SHGFI.SHGFI_USEFILEATTRIBUTES;
            Shell.ShellApi.SHGetFileInfo("*.abc_x_y_z_123", 128, ref fileInfo, fileInfoCbfile, (uint)flags);
            icon = Icon.FromHandle(fileInfo.hIcon);
            ilSmall.Images.Add(icon);
            icon.Dispose();

            flags = Shell.ShellApi.SHGFI.SHGFI_ICON | Shell.ShellApi.SHGFI.SHGFI_USEFILEATTRIBUTES;
            Shell.ShellApi.SHGetFileInfo("*.*", 16, ref fileInfo, fileInfoCbfile, (uint)flags);
            icon = Icon.FromHandle(fileInfo.hIcon);
            ilLarge.Images.Add(icon);
            icon.Dispose();
        }


        /// <summary>
        /// Converts length to kilobytes
        /// </summary>
        /// <param name="length"></param>
        /// <returns></returns>
        private string ConvertLength(long length)
        {
            string uom = "KB";
            // Lengths up to 1024 bytes, zero included, show as 1 KB. Larger ones are divided by
            // 1024 with integer division: 5000 bytes gives 4 and prints "4 KB", and 3,000,000
            // gives 2929 and prints "2,929 KB" with the current culture's group separator.
            if (length > 1024)
            {
                length /= 1024;
                uom = "KB";
            }
            else
                length = 1;

            return length.ToString("n0") + " " + uom;
        }
        /// <summary>
        /// Tells whether an extension, as Path.GetExtension gives it with its leading dot, belongs
        /// to the chosen file type entry. For example, ".SHP" becomes "SHP" and is compared with
        /// each listed extension in upper case. An empty extension is rejected before Remove(0, 1)
        /// would throw on it.
        /// </summary>
        public bool CheckExtension(string ext)
        {
            if (ext == "") return false;

            ext = ext.Remove(0, 1).ToUpper();

            // In table mode, dBase files pass whichever file type is selected.
            if (TableOnly && ext == "DBF") return true;

            foreach (string se in SupportedFileTypes.Array[FileTypeSelectedIndex].Extensions)
            {
                bool b = se.ToUpper() == ext;
                if (b) return b;
            }

            return false;
        }
        /// <summary>
        /// Fires when the user or SetFilterVisibility changes the entry, and re-reads the list with
        /// the new extension set.
        /// </summary>
        private void cbFileType_SelectedIndexChanged(object sender, EventArgs e)
        {
            FileTypeSelectedIndex = cbFileType.SelectedIndex;
            ReadFolderForItem(stvFolders .SelectedShellItem );
        }

        /// <summary>
        /// Reads the newly selected folder, which sets CurrentFolderItem before returning, then
        /// shows its path. New Folder and New File Geodatabase are disabled while inside a file
        /// geodatabase.
        /// </summary>
        private void stvFolders_SelectedItem(object sender, OBRITRA.ShellTreeView.ShellTreeViewEventArgs e)
        {
            ReadFolderForItem(e.SelectedShellItem);

            tbPath.Text = CurrentFolderItem?.FullPath;


            if (CurrentFolderItem.Type == FileType.FileGdb)
            {
                tsbNewFolder.Enabled = false;
                tsbNewFileGdb.Enabled = false;
            }
            else
            {
                tsbNewFolder.Enabled = true;
                tsbNewFileGdb.Enabled = true;
            }
        }

        
        /// <summary>
        /// Accepts or opens the first selected row. fromOkButton is true for the OK button and
        /// Enter and false for a double-click; it only matters in workplace mode, where OK accepts
        /// a folder or geodatabase row and a double-click opens it.
        /// </summary>
        private void EnterListViewItem(bool fromOkButton)
        {
            // In save mode a typed name is checked first. Invalid characters stop here, and a name
            // matching something that exists asks before CloseOK sets the dialog result. Execution
            // then goes on to the selected-row checks below.
            if (InSaveMode && tbFileName.Text != "")
            {
                if (Path.GetInvalidFileNameChars().Any(ch => tbFileName.Text.Contains(ch)))
                {
                    MessageBox.Show("Please enter a valid file name!");
                    return;
                }

                bool fileExists = false;
                // Inside a file geodatabase the listed layer names are its contents, so the name
                // is matched against row texts, ignoring case.
                if (CurrentFolderItem.Type == FileType.FileGdb)
                {
                    fileExists = lvFiles.Items.OfType<ListViewItem>().Any(lv => string.Equals(lv.Text, tbFileName.Text, StringComparison.InvariantCultureIgnoreCase));
                }
                else
                {
                    if (File.Exists(Path.Combine(CurrentFolderItem.FullPath, tbFileName.Text)))
                    {
                        fileExists = true;
                    }
                    else
                    {
                        // A name also counts as taken when its base name exists with any supported
                        // extension. Typing either "roads" or "roads.shp" tests "roads." + every
                        // extension of every entry in SupportedFileTypes.
                        string newFileNameWoExt = Path.GetFileNameWithoutExtension(tbFileName.Text);
                        fileExists = SupportedFileTypes.Array.Any(sft => sft.Extensions.Any(ext => File.Exists(Path.Combine(CurrentFolderItem.FullPath, newFileNameWoExt + "." + ext))));
                    }

                    // ESRI RASTER OR TIN
                    if (!fileExists)
                    {
                        // An ESRI grid or TIN is a folder, so the name is also tested as a folder
                        // holding a grid or TIN data file.
                        string asGridFolder = Path.Combine(CurrentFolderItem.FullPath, tbFileName.Text);
                        string file = asGridFolder + EsriDataFile;
                        fileExists = File.Exists(file);
                        if (!fileExists)
                        {
                            file = asGridFolder + EsriTinDataFile;
                            fileExists = File.Exists(file);
                        }
                    }
                }
                if (fileExists)
                {
                    if (MessageBox.Show(@"File exists!  Do you want to overwrite it?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
                    {
                        return;
                    }
                }
                CloseOK();
            }

            // The rest handles the selected row; with nothing selected, the call ends here.
            if (lvFiles.SelectedItems.Count == 0) return;

            ListViewItem li = lvFiles.SelectedItems[0];
            FileItem fi = (FileItem)li.Tag;



            // Folder and file geodatabase rows are opened in the tree by PIDL, which raises
            // stvFolders_SelectedItem and lists them. In workplace mode, OK or Enter accepts them
            // instead.
            if (fi.Type == FileType.Folder || fi.Type == FileType.FileGdb)
            {
                if (WorkplaceOnly & fromOkButton)
                {
                    CloseOK();
                }
                else
                {
                    stvFolders.OpenSubfolder(fi.ShellItem.PIDL);
                }
            }
            else
            {
                // A file or layer row is accepted. In save mode this needs a filled name box,
                // which lvFiles_SelectedIndexChanged fills when the row is selected.
                if (InSaveMode)
                {
                    if (tbFileName.Text == "")
                    {
                        MessageBox.Show("Please enter a file name!");
                        return;
                    }
                }

                CloseOK();
            }
        }

        /// <summary>
        /// Setting DialogResult to OK closes the modal dialog once the current handler returns; the
        /// folder to reopen next time is recorded first.
        /// </summary>
        private void CloseOK()
        {
            // Save mode remembers the current folder. Open mode remembers the folder holding the
            // selected row's FullFileName, which needs a selected row. For an ESRI grid that file
            // is the data file inside the grid folder, so the grid folder is stored; for a
            // geodatabase layer it is the .gdb path, so its parent is stored.
            if (InSaveMode)
            {
                LastFolder = CurrentFolderItem.FullPath;
                // A file geodatabase is remembered by its parent: saving into "maps" + "city.gdb"
                // stores "maps".
                if (CurrentFolderItem.Type == FileType.FileGdb) LastFolder = Path.GetDirectoryName(LastFolder);
            }
            else LastFolder = Path.GetDirectoryName(GeoFileItem.FullFileName);
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Token source and task of the read in progress; ReadFolderForItem replaces both for each
        /// read.
        /// </summary>
        private System.Threading.CancellationTokenSource ctsReadFolder;
        private System.Threading.Tasks.Task ReadFolderTask;
        /// <summary>
        /// Starts listing the contents of shellItem, with only one read running at a time.
        /// </summary>
        private void ReadFolderForItem(Shell.ShellItem shellItem)
        {

            // The previous read is cancelled and then waited for, so its rows cannot mix with the
            // new ones and CurrentFolderItem is not changed while it still runs. An
            // AggregateException from Wait is swallowed, whatever its inner exception.
            if (ctsReadFolder != null)
            {
                ctsReadFolder.Cancel();
            }

            if (ReadFolderTask != null)
            {
                try
                {
                    ReadFolderTask.Wait();
                }
                catch (AggregateException ae)
                {
                    if (ae.InnerException is OperationCanceledException)
                    {

                    }
                }
            }

            lvFiles.Items.Clear();
            // The sorter is removed while rows are added, so a single Add does not re-sort the
            // list. The continuation below restores it, and assigning a sorter sorts the finished
            // list.
            lvFiles.ListViewItemSorter = null;

            // The folder itself is typed here, when it is selected, so that the path box and the
            // create buttons, which read CurrentFolderItem right after this call, show this folder
            // and not the one read before. The read below lists what it holds.
            if (shellItem != null) CurrentFolderItem = InitFileItemForFolder(PrepareFileItemForShellItem(shellItem));

            // Each read gets its own token, and rows posted with it are dropped once it is
            // cancelled.
            ctsReadFolder = new System.Threading.CancellationTokenSource();

            var token = ctsReadFolder.Token;

            // The task is created unstarted so the continuation is attached before the task can
            // finish.
            ReadFolderTask = new System.Threading.Tasks.Task(() => ReadFolderForItemTaskAction(shellItem, token));
            // Runs after the read however it ended. Its BeginInvoke queues behind the row posts
            // the read already made, so the sorter returns after every row is in. The first row is
            // selected only when the list has focus.
            Task t = ReadFolderTask.ContinueWith((p) =>
            {
                this.BeginInvoke((Action)(() =>
                {
                    lvFiles.ListViewItemSorter = FileListViewSorter;
                    if (lvFiles.Focused && lvFiles.Items.Count > 0) lvFiles.Items[0].Selected = true;
                }));

            });
            ReadFolderTask.Start();

        }
        /// <summary>
        /// Posts one row to the UI thread; the worker never touches the list itself.
        /// </summary>
        private void AddFileItemToListViewXThread(FileItem fileItem, System.Threading.CancellationToken token)
        {
            this.BeginInvoke((Action)(() =>
            {
                // A row still queued from a cancelled read would land in the list cleared for the
                // next read, so it is dropped.
                if (token.IsCancellationRequested) return;
                ListViewItem lvItem = CreateListViewItem(fileItem);
                lvFiles.Items.Add(lvItem);
                // Repaints at every tenth row (10, 20, ...) so a long folder shows progress while
                // it loads.
                if (lvFiles.Items.Count % 10 == 0)
                    lvFiles.Refresh();
            }));
        }

        /// <summary>
        /// Finds the row whose Tag is this same FileItem object and copies its icon index to it on
        /// the UI thread. Rows are matched by reference, not by name.
        /// </summary>
        private void UpdateListItemIconIndexXThread(FileItem fi)
        {
            this.BeginInvoke((Action)(() =>
            {
                foreach (ListViewItem Item in lvFiles.Items)
                {
                    if (Item.Tag == fi)
                    {
                        Item.ImageIndex = fi.IconIndex;
                        break;
                    }
                }
            }));
        }

        /// <summary>
        /// Builds an untyped item from a shell item. The path and display name come from the shell,
        /// and LayerName drops the extension, so "roads.shp" gives "roads". Callers type the item
        /// afterwards with InitFileItemForFolder, ReadOgrLayers or GetGeoType.
        /// </summary>
        private FileItem PrepareFileItemForShellItem(Shell.ShellItem shellItem)
        {
            FileItem fileItem = new FileItem()
            {
                ShellItem = shellItem,
                FullPath = shellItem.GetPath(),
                Name = shellItem.DisplayName,
                GeoItem = new GeoFileItem()
                {
                    FullFileName = shellItem.GetPath(),
                    LayerName = Path.GetFileNameWithoutExtension(shellItem.DisplayName)
                },
                Type = FileType.Unknown
            };

            return fileItem;
        }

        /// <summary>
        /// Types a folder by marker files in a fixed order: grid data file, then TIN data file,
        /// then a "gdb" file, else a plain folder. A folder holding several markers takes the first
        /// match. Only a grid points FullFileName at its data file; a TIN or geodatabase keeps the
        /// folder path.
        /// </summary>
        private FileItem InitFileItemForFolder(FileItem fileItem)
        {
            // Appending an empty string turns a null path into an empty one, so the marker tests
            // below simply fail for shell items without a file system path.
            string fullPath = fileItem.FullPath + "";


            string fullfilepath = fullPath + EsriDataFile;
            if (File.Exists(fullfilepath))
            {
                fileItem.Type = FileType.EsriRaster;
                fileItem.GeoItem.FileType = GeoFileType.EsriRaster;
                fileItem.GeoItem.GeoType = GeoType.Raster;
                fileItem.GeoItem.FullFileName = fullfilepath;
            }
            else
            {
                fullfilepath = fullPath + EsriTinDataFile;
                if (File.Exists(fullfilepath))
                {
                    fileItem.Type = FileType.EsriTin;
                    fileItem.GeoItem.FileType = GeoFileType.EsriTin;
                    fileItem.GeoItem.GeoType = GeoType.Surface;
                }
                else
                {
                    fullfilepath = fullPath + EsriFileGdb;
                    if (File.Exists(fullfilepath))
                    {
                        fileItem.Type = FileType.FileGdb;
                        fileItem.GeoItem.FileType = GeoFileType.FileGDB;
                    }
                    else
                    {
                        fullfilepath = fullPath;
                        fileItem.Type = FileType.Folder;
                        fileItem.GeoItem.FileType = GeoFileType.Folder;
                    }
                }
            }

            // The size and date of a grid, TIN or geodatabase come from its marker file. A plain
            // folder gets size 0 and its own date, which is skipped when there is no path.
            if (fileItem.Type != FileType.Folder)
            {
                FileInfo fi = new FileInfo(fullfilepath);
                fileItem.Size = fi.Length;
                fileItem.LastWriteTime = fi.LastWriteTime;

            }
            if (fileItem.Type == FileType.Folder && !string.IsNullOrEmpty(fullPath))
            {
                var di = new DirectoryInfo(fullPath);
                fileItem.Size = 0;
                fileItem.LastWriteTime = di.LastWriteTime;
            }

            return fileItem;
        }

        /// <summary>
        /// Types a file by extension: shapefiles by the shape type in their main header, .DBF files
        /// as tables, and anything else as raster. It changes and returns the same item.
        /// </summary>
        private FileItem GetGeoType(FileItem fileItem)
        {
            string ext = System.IO.Path.GetExtension(fileItem.FullPath).ToUpper();
            if (ext == ".SHP")
            {
                // The reader is closed in the finally block whatever the header holds. A shape
                // type not handled in the switch leaves the row's type as it was.
                ShapeFile.ShapeFileReader sf = new ShapeFile.ShapeFileReader(fileItem.FullPath);
                fileItem.GeoItem.FileType = GeoFileType.Shapefile;
                try
                {
                    switch (sf.MainHeader.ShapeType)
                    {
                        case ShapeFile.ShapeTypes.PointZ:
                        case ShapeFile.ShapeTypes.PointM:
                        case ShapeFile.ShapeTypes.Point:
                            fileItem.Type = FileType.Point;
                            fileItem.GeoItem.GeoType = GeoType.Point;
                            break;
                        // Multipoint shapefiles keep FileType.Point for the row but report
                        // GeoType.Multipoint.
                        case ShapeFile.ShapeTypes.MultiPointM:
                        case ShapeFile.ShapeTypes.MultiPointZ:
                        case ShapeFile.ShapeTypes.MultiPoint:
                            fileItem.Type = FileType.Point;
                            fileItem.GeoItem.GeoType = GeoType.Multipoint;
                            break;
                        case ShapeFile.ShapeTypes.PolyLine:
                        case ShapeFile.ShapeTypes.PolyLineM:
                        case ShapeFile.ShapeTypes.PolyLineZ:
                            fileItem.Type = FileType.Polyline;
                            fileItem.GeoItem.GeoType = GeoType.Polyline;
                            break;
                        case ShapeFile.ShapeTypes.Polygon:
                        case ShapeFile.ShapeTypes.PolygonM:
                        // MultiPatch shapefiles are listed as polygons.
                        case ShapeFile.ShapeTypes.MultiPatch:
                            fileItem.Type = FileType.Polygon;
                            fileItem.GeoItem.GeoType = GeoType.Polygon;
                            break;
                        case ShapeFile.ShapeTypes.PolygonZ:
                            {
                                fileItem.Type = FileType.Polygon;
                                fileItem.GeoItem.GeoType = GeoType.Polygon;
                                // Only with RecognizeSurfaces is the first shape read. If it has
                                // exactly 4 points, such as a closed triangle of three corners
                                // plus the repeated first point, the file is typed as a surface. A
                                // file with no shapes stays a polygon.
                                if (RecognizeSurfaces)
                                {
                                    if (sf.MoveNext())
                                    {
                                        if (((ShapeFile.PolygonZ)sf.Current).NumPoints == 4)
                                        {
                                            fileItem.Type = FileType.Surface;
                                            fileItem.GeoItem.GeoType = GeoType.Surface;
                                        }
                                    }
                                }
                                break;
                            }
                    }

                }
                finally
                {
                    sf.Close();
                }
            }
            else if (ext == ".DBF")
            {
                fileItem.Type = FileType.Table;
                fileItem.GeoItem.GeoType = GeoType.Table;
            }
            else
            { // must be raster
                // Everything else that passed CheckExtension is listed as a raster.
                fileItem.Type = FileType.Raster;
                fileItem.GeoItem.FileType = GeoFileType.Raster;
                fileItem.GeoItem.GeoType = GeoType.Raster;
            }

            return fileItem;
        }


        /// <summary>
        /// Rows for a file OGR reads as vector data (GeoPackage, GeoJSON, KML, DXF, MapInfo, CSV ...),
        /// typed by the driver that reads it and by each layer's geometry. A GeoPackage, or a file of
        /// several layers, gives one row per layer named file + FilePartSeparator + layer, and so is
        /// the layer's FullFeatureName. Shapefiles and dBase tables are left to GetGeoType, and so is
        /// what OGR does not read as vector data (null).
        /// </summary>
        private List<FileItem> ReadOgrLayers(FileItem fileItem)
        {
            // Shapefiles and dBase files are not opened through OGR here, so GetGeoType keeps
            // handling them.
            string ext = Path.GetExtension(fileItem.FullPath).ToUpper();
            if (ext == ".SHP" || ext == ".DBF") return null;

            // Opened read-only with update flag 0. Ogr.Open returns null for files no driver
            // reads, and the caller then falls back to GetGeoType.
            DataSource dataSource = Ogr.Open(fileItem.FullPath, 0);
            if (dataSource == null) return null;
            try
            {
                string driverName = dataSource.GetDriver().GetName();
                GeoFileType fileType;
                // Drivers missing from OgrFileTypes report GeoFileType.Unknown, but their layers
                // are still typed by geometry.
                if (!OgrFileTypes.TryGetValue(driverName, out fileType)) fileType = GeoFileType.Unknown;
                int count = dataSource.GetLayerCount();
                // A single layer in a file other than a GeoPackage reuses the file's own item, so
                // its row keeps the file name and gets no FullFeatureName. A file with zero layers
                // yields an empty list, not null, and so gets no row at all. A "city.gpkg" with
                // layers "roads" and "parks" yields two rows: "city.gpkg" + separator + "roads",
                // and the same with "parks".
                bool oneRowPerLayer = count > 1 || fileType == GeoFileType.GeoPackage;
                List<FileItem> items = new List<FileItem>();
                for (int pos = 0; pos < count; pos++)
                {
                    Layer layer = dataSource.GetLayerByIndex(pos);
                    string layerName = layer.GetName();
                    FileItem item = fileItem;
                    if (oneRowPerLayer)
                    {
                        // Per-layer rows share the file's shell item, path, size and date, but
                        // each gets its own GeoFileItem.
                        item = new FileItem()
                        {
                            ShellItem = fileItem.ShellItem,
                            FullPath = fileItem.FullPath,
                            Name = fileItem.Name + FileItem.FilePartSeparator + layerName,
                            Size = fileItem.Size,
                            LastWriteTime = fileItem.LastWriteTime,
                            GeoItem = new GeoFileItem() { FullFileName = fileItem.FullPath, FullFeatureName = fileItem.FullPath + FileItem.FilePartSeparator + layerName }
                        };
                    }
                    item.GeoItem.LayerName = layerName;
                    item.GeoItem.LayerIndex = pos;
                    item.GeoItem.FileType = fileType;

                    // Layers that may hold any geometry (DXF, MapInfo, KML ...) are typed by their
                    // first feature's geometry.
                    wkbGeometryType geomType = layer.GetGeomType();
                    if (geomType == wkbGeometryType.wkbUnknown)
                    {
                        using (Feature feature = layer.GetNextFeature())
                        {
                            // A layer with no features, or whose first feature has no geometry,
                            // stays wkbUnknown and is typed as a table.
                            Geometry geometry = feature?.GetGeometryRef();
                            if (geometry != null) geomType = geometry.GetGeometryType();
                        }
                    }
                    SetTypeFromGeometry(item, geomType);
                    // Layers and the data source are disposed here; the rows keep only names,
                    // indexes and types.
                    layer.Dispose();
                    items.Add(item);
                }
                return items;
            }
            finally
            {
                dataSource.Dispose();
            }
        }

        /// <summary>OGR driver name -> the file type a row reports.</summary>
        private static readonly Dictionary<string, GeoFileType> OgrFileTypes = new Dictionary<string, GeoFileType>()
        {
            { "ESRI Shapefile", GeoFileType.Shapefile }, { "OpenFileGDB", GeoFileType.FileGDB }, { "FileGDB", GeoFileType.FileGDB },
            { "GPKG", GeoFileType.GeoPackage }, { "GeoJSON", GeoFileType.GeoJSON }, { "GeoJSONSeq", GeoFileType.GeoJSON },
            { "KML", GeoFileType.KML }, { "LIBKML", GeoFileType.KML }, { "DXF", GeoFileType.DXF },
            { "MapInfo File", GeoFileType.MapInfo }, { "CSV", GeoFileType.CSV }
        };

        /// <summary>
        /// Builds the Name, Size and Date Modified columns and stores the FileItem in Tag, which
        /// the handlers cast back.
        /// </summary>
        private ListViewItem CreateListViewItem(FileItem fileItem)
        {
            ListViewItem listViewItem = new ListViewItem(fileItem.Name, fileItem.IconIndex);
            // Folders show an empty size. Every other row, layer rows included, shows
            // ConvertLength of its Size.
            if (fileItem.Type != FileType.Folder)
            {
                listViewItem.SubItems.Add(ConvertLength(fileItem.Size));
            }
            else
            {
                listViewItem.SubItems.Add("");
            }
            
            // The date column is left out for years up to 1900, such as the default DateTime of
            // year 1 on items whose date was never set, like file geodatabase layer rows.
            if (fileItem.LastWriteTime.Year > 1900)
            {
                listViewItem.SubItems.Add(fileItem.LastWriteTime.ToString());
            }
            listViewItem.Tag = fileItem;

            return listViewItem;
        }

        /// <summary>
        /// Worker body of a read. It does not touch controls, hands rows to the UI thread through
        /// AddFileItemToListViewXThread, and checks the token between items.
        /// </summary>
        private void ReadFolderForItemTaskAction(Shell.ShellItem shellItem, System.Threading.CancellationToken token)
        {
            try
            {
                 if (shellItem == null) return;

            // ReadFolderForItem typed the folder before this read started.
            FileItem fileItem = CurrentFolderItem;

            // If file gdb - read its layers
            if (fileItem.Type == FileType.FileGdb)
            {
                // In workplace mode a geodatabase's layers are not listed, so the list stays empty
                // inside it.
                if (WorkplaceOnly)
                {
                    return;
                }
                // Otherwise its layers are listed in place of files.
                ReadFolderForFileGdb(fileItem, token);
                return;
            }

            // A grid or TIN folder lists nothing.
            if (fileItem.Type != FileType.Folder)
            {
                return;
            }


                // Subfolders come first and are typed by marker files; they are not passed to
                // FilterFolder or Filter.
                foreach (Shell.ShellItem si in shellItem.GetSubFolders(token))
                {


                    if (token.IsCancellationRequested)
                    {
                        break;
                    }

                    if (Path.GetExtension(si.GetPath()).ToUpper() == ".ZIP")
                    {
                        continue;
                    }

                    FileItem fi2 = PrepareFileItemForShellItem(si);
                    InitFileItemForFolder(fi2);

                    // Workplace mode hides grid and TIN folders and keeps plain folders and
                    // geodatabases.
                    if (WorkplaceOnly && (fi2.Type == FileType.EsriTin || fi2.Type == FileType.EsriRaster))
                    {
                        continue;
                    }


                    AddFileItemToListViewXThread(fi2, token);
                }
                 
                // Files are read only outside workplace mode.
                if (!WorkplaceOnly)
                {
                    foreach (ShellItem si in shellItem.GetItems(token))
                    {

                        if (token.IsCancellationRequested)
                        {
                            break;
                        }

                        string ext = System.IO.Path.GetExtension(si.GetPath()).ToUpper();

                        // Only extensions of the chosen file type entry go on, plus .DBF in table
                        // mode.
                        if (!CheckExtension(ext))
                        {
                            continue;
                        }


                        // A file that is gone, unreadable, denied or badly named throws one of the
                        // exceptions caught below and is skipped, and the loop goes on with the
                        // next file.
                        try
                        {
                            FileItem fi2 = PrepareFileItemForShellItem(si);
                            // Size and date are read before typing, so per-layer rows copied in
                            // ReadOgrLayers carry them too.
                            FileInfo fi4 = new FileInfo(fi2.FullPath);

                            fi2.Size = fi4.Length;
                            fi2.LastWriteTime = fi4.LastWriteTime;

                            // A file OGR reads as vector data gives a row per layer; the rest are
                            // typed by GetGeoType.
                            foreach (FileItem fi3 in ReadOgrLayers(fi2) ?? new List<FileItem>() { GetGeoType(fi2) })
                            {
                                // Every row must pass FilterFolder. Filter, when set, applies only
                                // to rows that are not folders or geodatabases.
                                if (FilterFolder(fi3) && ((fi3.Type != FileType.Folder && fi3.Type != FileType.FileGdb && Filter != null) ? Filter(fi3) : true))
                                {
                                    AddFileItemToListViewXThread(fi3, token);
                                }
                            }
                        }
                        catch (IOException)
                        {
                            
                        }
                        catch (UnauthorizedAccessException)
                        {
                            
                        }
                        catch (ArgumentException)
                        {

                        }
                    }
                }

            }
            catch (ArgumentException)
            {

                
            }
            catch (Exception exc)
            {
                // Any other failure ends the read with a message naming the folder and the error;
                // an ArgumentException ends it silently.
                string message = "Cannot read folder: " + shellItem?.DisplayName + "\nPath: " + shellItem?.Path + "\n\nError:\n" + exc.Message ;
                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Continuation body that types each item of the preceding task's list with GetGeoType and
        /// updates that row's icon, stopping once the token is cancelled. precedent.Result rethrows
        /// a failure of the precedent wrapped in an AggregateException.
        /// </summary>
        private void ReadGeoTypeTaskAction(Task<List<FileItem>> precedent, System.Threading.CancellationToken token)
        {
             
             List<FileItem> fis = precedent.Result; 
            foreach (FileItem fi2 in fis)
            {
                if (token.IsCancellationRequested)
                {
                    break;
                }

                GetGeoType(fi2);

                UpdateListItemIconIndexXThread(fi2);
            }
        }

        /// <summary>
        /// Returns an open data source and the driver that opened it, both owned by the caller. It
        /// returns (null, null) when the OpenFileGDB driver is not registered, or when no attempt
        /// opens the path.
        /// </summary>
        private (DataSource, Driver) OpenFileGdbDataset(string path)
        {
            // Try the OpenFileGDB driver first and fall back to the FileGDB driver.
            DataSource vectorDataset = null;
            Driver driver = Ogr.GetDriverByName("OpenFileGDB");
            if (driver == null)
            {
                return (null, driver);
            }

            // Each driver is tried read-only (0) and, only if that throws, in update mode (1). A
            // null result without an exception goes straight on to the next driver.
            try
            {
                vectorDataset = driver.Open(path, 0);
            }
            catch
            {
                try
                {
                    vectorDataset = driver.Open(path, 1);
                }
                catch
                {
                }
                
            }

            // The first driver is disposed before the second is looked up.
            if (vectorDataset == null)
            {
                driver.Dispose();
                driver = Ogr.GetDriverByName("FileGDB");
                if (driver == null)
                {
                    return (null, driver);
                }
                try
                {
                    vectorDataset = driver.Open(path, 0);
                }
                catch
                {
                    try
                    {
                        vectorDataset = driver.Open(path, 1);
                    }
                    catch
                    {
                    }
                }
            }
            // On failure the last driver is disposed here, so the caller gets null for both.
            if (vectorDataset == null)
            {
                driver.Dispose();
                driver = null;
            }
            return (vectorDataset, driver);
        }

        /// <summary>Types a layer's row by the geometry type OGR reports for it.</summary>
        private static void SetTypeFromGeometry(FileItem fileItem, wkbGeometryType geomType)
        {
            switch (geomType)
            {
                case wkbGeometryType.wkbPolygon:
                case wkbGeometryType.wkbMultiPolygon:
                case wkbGeometryType.wkbPolygon25D:
                case wkbGeometryType.wkbMultiPolygon25D:
                case wkbGeometryType.wkbPolygonM:
                case wkbGeometryType.wkbMultiPolygonM:
                case wkbGeometryType.wkbPolygonZM:
                case wkbGeometryType.wkbMultiPolygonZM:
                    fileItem.Type = FileType.Polygon;
                    fileItem.GeoItem.GeoType = GeoType.Polygon;
                    break;

                case wkbGeometryType.wkbLineString:
                case wkbGeometryType.wkbMultiLineString:
                case wkbGeometryType.wkbLineString25D:
                case wkbGeometryType.wkbMultiLineString25D:
                case wkbGeometryType.wkbLineStringM:
                case wkbGeometryType.wkbMultiLineStringM:
                case wkbGeometryType.wkbLineStringZM:
                case wkbGeometryType.wkbMultiLineStringZM:
                    fileItem.Type = FileType.Polyline;
                    fileItem.GeoItem.GeoType = GeoType.Polyline;
                    break;
                case wkbGeometryType.wkbMultiPoint:
                case wkbGeometryType.wkbMultiPoint25D:
                case wkbGeometryType.wkbMultiPointM:
                case wkbGeometryType.wkbMultiPointZM:
                    fileItem.Type = FileType.Multipoint;
                    fileItem.GeoItem.GeoType = GeoType.Multipoint;
                    break;
                case wkbGeometryType.wkbPoint:
                case wkbGeometryType.wkbPoint25D:
                case wkbGeometryType.wkbPointM:
                case wkbGeometryType.wkbPointZM:
                    fileItem.Type = FileType.Point;
                    fileItem.GeoItem.GeoType = GeoType.Point;
                    break;
                default:
                    fileItem.Type = FileType.Table;
                    fileItem.GeoItem.GeoType = GeoType.Table;
                    break;
            }
        }

        /// <summary>
        /// Lists a file geodatabase's layers as rows named by layer, with FullFeatureName set to
        /// path + FileItem.FilePartSeparator + layer name. Each row is typed by the geometry type
        /// its layer declares; no feature is read.
        /// </summary>
        private void ReadFolderForFileGdb(FileItem fileItem, System.Threading.CancellationToken token)
        {

            string dataSource = fileItem.FullPath;


            
            var(vectorDataset, driver) = OpenFileGdbDataset(dataSource);

            // When neither driver opens the geodatabase, an error is shown. driver is null then,
            // hence the null-conditional Dispose.
            if (vectorDataset == null)
            {
                MessageBox.Show("Cannot open file. Unsupported FileGdb format.:\n" + dataSource, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                driver?.Dispose();
                return;
            }

            try
            {
                int pos = 0;

                // The layer count is asked on each pass, and the token is checked between layers.
                for (pos = 0; pos < vectorDataset.GetLayerCount(); pos++)
                {
                    if (token.IsCancellationRequested)
                    {
                        break;
                    }

                    Layer layer = vectorDataset.GetLayerByIndex(pos);
                    string layerName = layer.GetName();
                    FileItem fileItemfgdb = new FileItem();
                    fileItemfgdb.Name = layerName;
                    fileItemfgdb.FullPath = dataSource;

                    fileItemfgdb.GeoItem = new GeoFileItem() { FileType = GeoFileType.FileGDB, FullFileName = dataSource, LayerName = layerName, LayerIndex = pos, FullFeatureName = dataSource + FileItem.FilePartSeparator + layerName };

                    SetTypeFromGeometry(fileItemfgdb, layer.GetGeomType());

                    layer.Dispose();

                    // Layers typed as tables are skipped unless the dialog is in table or save
                    // mode. The rest pass when there is no Filter, or when Filter accepts them.
                    if (!TableOnly && fileItemfgdb.Type == FileType.Table && !InSaveMode)
                    {
                    }
                    else if (Filter == null || Filter(fileItemfgdb))
                    {
                        AddFileItemToListViewXThread(fileItemfgdb, token);
                    }
                }
            }
            finally
            {
                // The data source and its driver are released whether the loop ends, breaks or
                // throws.
                vectorDataset.Dispose();
                driver.Dispose();
            }


        }

        private void tsbUp_Click(object sender, EventArgs e)
        {
            stvFolders.OneLevelUp();
        }

        /// <summary>
        /// Only a left double-click on a row acts; double-clicking empty space does nothing. It
        /// passes false, so in workplace mode a folder is opened, not accepted.
        /// </summary>
        private void lvFiles_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            var o = lvFiles.GetItemAt(e.X, e.Y);
            if (e.Button == MouseButtons.Left && o != null) EnterListViewItem(false);
        }

        private void lvFiles_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Enter acts like the OK button and Backspace goes one folder up. Handled keeps the
            // list view from also processing the key.
            if (e.KeyChar == 13)
            {
                e.Handled = true;
                EnterListViewItem(true);
            }
            if (e.KeyChar == 8)
            {
                e.Handled = true;
                stvFolders.OneLevelUp();
            }
        }

        private void OK_Click(object sender, EventArgs e)
        {
            EnterListViewItem(true);
        }

        /// <summary>
        /// Each of the three view handlers checks its own menu item, clears the other two, and
        /// switches the list view mode.
        /// </summary>
        private void tsmiDetails_Click(object sender, EventArgs e)
        {
            tsmiDetails.Checked = true;
            tsmiList.Checked = false;
            tsmiLargeIcons.Checked = false;
            lvFiles.View = View.Details;
        }

        private void tsmiLargeIcons_Click(object sender, EventArgs e)
        {
            tsmiDetails.Checked = false;
            tsmiList.Checked = false;
            tsmiLargeIcons.Checked = true;
            lvFiles.View = View.LargeIcon;
        }

        private void tsmiList_Click(object sender, EventArgs e)
        {
            tsmiDetails.Checked = false;
            tsmiList.Checked = true;
            tsmiLargeIcons.Checked = false;
            lvFiles.View = View.List;
        }

        /// <summary>
        /// On first show the dialog is visible, so the folder SetPath moved the tree to is read
        /// here and the path box shows it. Save mode with an editable name focuses the name box;
        /// other modes focus the list.
        /// </summary>
        private void OpenLayerDialog_Shown(object sender, EventArgs e)
        {
            ReadFolderForItem(stvFolders.SelectedShellItem);
            tbPath.Text = CurrentFolderItem?.FullPath;
            if (InSaveMode && !WorkplaceOnly)
                tbFileName.Focus();
            else
                lvFiles.Focus();

            // Gives the list the Explorer visual style through the Win32 SetWindowTheme call.
            Shell.Win32.SetWindowTheme(lvFiles.Handle, "Explorer", null);
        }

        /// <summary>
        /// Keeps SelectedFileItem and the name box in step with the selection. File and layer rows
        /// put their Name in the box, while folders, geodatabases and an empty selection clear it.
        /// For a per-layer row that Name is file + separator + layer.
        /// </summary>
        private void lvFiles_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lvFiles.SelectedItems.Count > 0 && lvFiles.SelectedItems[0].Tag != null)
                SelectedFileItem = (FileItem)lvFiles.SelectedItems[0].Tag;
            else SelectedFileItem = null;

            if (SelectedFileItem != null && SelectedFileItem.Type != FileType.Folder && SelectedFileItem.Type != FileType.FileGdb)
            {
                tbFileName.Text = SelectedFileItem.Name;
            }
            else
            {
                tbFileName.Text = "";
            }
        }

        /// <summary>
        /// After Cancel or closing the window, the selection is cleared, so GeoFileItem returns
        /// null and SelectedItems is empty.
        /// </summary>
        private void ValbeLix_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (DialogResult != DialogResult.OK)
            {
                lvFiles.SelectedItems.Clear();
            }
        }

        /// <summary>
        /// Opens the dialog for tables. .DBF files are listed under any file type entry,
        /// geodatabase tables are kept, and the Filter keeps only GeoType.Table rows while hiding
        /// the file type combo. Returns the first selected row's item, or null on cancel.
        /// </summary>
        public GeoFileItem OpenTable()
        {
            TableOnly = true;
            Filter = i => i.GeoItem.GeoType == GeoType.Table;
            if (ShowDialog() != DialogResult.OK)
                return null;
            else
                return GeoFileItem;
        }

        /// <summary>
        /// Turns the dialog into a save dialog. It returns a new item built from the current folder
        /// and the name box, not from the selected row, with GeoType Unknown and LayerIndex 0, or
        /// null on cancel.
        /// </summary>
        public GeoFileItem Save()
        {

            // The extra tool strip holds New Folder and New File Geodatabase. The name box is
            // editable except in workplace mode.
            toolStripSave.Visible = true;
            tbFileName.ReadOnly = WorkplaceOnly;
            this.Text = "Save";
            InSaveMode = true;
            if (ShowDialog() != DialogResult.OK) return null;
            else
            {
                GeoFileItem returnGeoItem = new GeoFileItem()
                {
                    LayerName = tbFileName.Text,
                    GeoType = GeoType.Unknown,
                    LayerIndex = 0
                };
                // Inside a geodatabase the name is a new layer: FullFileName is the .gdb path, and
                // FullFeatureName adds separator + name. Elsewhere FullFileName is Path.Combine of
                // the folder and the name, such as "maps" and "roads.shp", and FileType stays
                // Unknown.
                if (CurrentFolderItem.Type == FileType.FileGdb)
                {
                    returnGeoItem.FileType = GeoFileType.FileGDB;
                    returnGeoItem.FullFileName = CurrentFolderItem.FullPath;
                    returnGeoItem.FullFeatureName = CurrentFolderItem.FullPath + FileItem.FilePartSeparator + tbFileName.Text;
                }
                else
                {
                    returnGeoItem.FileType = GeoFileType.Unknown;
                    returnGeoItem.FullFileName = Path.Combine(CurrentFolderItem.FullPath, tbFileName.Text);
                }
                return returnGeoItem;
            }
        }

        /// <summary>
        /// Save in workplace mode, where only folders and geodatabases are listed and OK accepts
        /// one of them. It returns the selected row's item rather than Save's result, and null on
        /// cancel or when no row is selected.
        /// </summary>
        public GeoFileItem SaveToWorkplace()
        {
            WorkplaceOnly = true;
            // Re-applies the tree's current path. The dialog is hidden, so no read starts until it
            // is shown.
            SetPath(stvFolders.SelectedShellItem.Path);
            if (Save() != null)
            {
                return GeoFileItem;
            }
            else return null;
        }
        #endregion

        /// <summary>
        /// Leaving the path box drops any unconfirmed edit and shows the current folder again.
        /// </summary>
        private void tbPath_Leave(object sender, EventArgs e)
        {
            tbPath.Text = CurrentFolderItem?.FullPath;
        }
        /// <summary>
        /// Return moves the tree to the typed path and then focuses the list. A path for which the
        /// tree throws is ignored, and the box shows the current folder again.
        /// </summary>
        private void tbPath_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                SetPath(tbPath.Text);
                e.Handled = true;
                lvFiles.Focus();
            }
        }

        /// <summary>
        /// Entering or clicking the box selects its whole text, so typing replaces the path.
        /// </summary>
        private void tbPath_Enter(object sender, EventArgs e)
        {
            tbPath.SelectAll();
        }

        private void tbPath_Click(object sender, EventArgs e)
        {
            tbPath.SelectAll();
        }

        /// <summary>
        /// Moves the tree to path and, while the dialog is visible, reads that folder once. Any
        /// exception from the tree is swallowed, and the path box then shows whatever folder is
        /// current.
        /// </summary>
        public void SetPath(string path)
        {
            try
            {
                // The handler is detached while the tree moves, so the tree's own selection event
                // does not start a read. A single read follows here, and only while the dialog is
                // visible. The handler is attached again below, also when the tree cannot go to
                // the path.
                stvFolders.SelectedItem -= new OBRITRA.ShellTreeView.SelectedItemDelegate(stvFolders_SelectedItem);
                stvFolders.SetPath(path);
                if (Visible) ReadFolderForItem(stvFolders.SelectedShellItem);
            }
            catch
            {

            }finally
            {
                // Adding a new delegate instance restores the handler. The removal above matched
                // the designer's subscription because delegates compare equal by target and
                // method.
                stvFolders.SelectedItem += new OBRITRA.ShellTreeView.SelectedItemDelegate(stvFolders_SelectedItem);

                tbPath.Text = CurrentFolderItem?.FullPath;

            }
        }

        /// <summary>
        /// Creates a folder under the current one and re-reads the list. The new row is selected
        /// only if the background read has already added it. CreateDirectory on a name that already
        /// exists succeeds without change.
        /// </summary>
        private void tsbNewFolder_Click(object sender, EventArgs e)
        {
            using (InputNameDialog dlg = new InputNameDialog())
            {
                dlg.Text = "New Folder";
                if (dlg.ShowDialog() != DialogResult.OK) return;

                string path = Path.Combine(CurrentFolderItem?.FullPath, dlg.NewName);
                Directory.CreateDirectory(path);

                // SetPath re-reads the same folder so the new subfolder is listed, and
                // UpdateCurrentFolder refreshes the tree's view of it.
                SetPath(CurrentFolderItem.FullPath);

                stvFolders.UpdateCurrentFolder();


                ListViewItem lvi = lvFiles.FindItemWithText(dlg.NewName);
                if (lvi != null)
                {
                    lvi.EnsureVisible();
                    lvi.Selected = true;
                    lvFiles.Focus();
                }
            }
        }

        /// <summary>
        /// Creates an empty file geodatabase in the current folder through the OpenFileGDB driver
        /// and re-reads the list.
        /// </summary>
        private void tsbNewFileGdb_Click(object sender, EventArgs e)
        {
            using (InputNameDialog dlg = new InputNameDialog())
            {
                dlg.Text = "New File Geodatabase";
                if (dlg.ShowDialog() != DialogResult.OK) return;

                string newFileGdbName = dlg.NewName;
                // ".gdb" is added unless the name already ends in it in any case: "parcels"
                // becomes "parcels.gdb", and "Parcels.GDB" stays as it is.
                if (System.IO.Path.GetExtension(newFileGdbName).ToUpper() != ".GDB")
                {
                    newFileGdbName += ".gdb";
                }

                DataSource gdb = Ogr.GetDriverByName("OpenFileGDB").CreateDataSource(Path.Combine(CurrentFolderItem?.FullPath, newFileGdbName), null);
                // Disposing the new data source closes it before the folder is read again.
                gdb.Dispose();

                SetPath(CurrentFolderItem.FullPath);

                stvFolders.UpdateCurrentFolder();


                ListViewItem lvi = lvFiles.FindItemWithText(newFileGdbName);
                if (lvi != null)
                {
                    lvi.EnsureVisible();
                    lvi.Selected = true;
                    lvFiles.Focus();
                }
            }
        }

        /// <summary>
        /// Shows or hides the file type label and combo, and always resets the combo to the
        /// all-supported entry. If that changes the index, cbFileType_SelectedIndexChanged re-reads
        /// the folder.
        /// </summary>
        private void SetFilterVisibility(bool visible)
        {
            toolStripLabelFilter.Visible = visible;
            cbFileType.Visible = visible;
            cbFileType.SelectedIndex = SupportedFileTypes.AllSupportedIndex;
        }

        /// <summary>
        /// Second test on file rows after CheckExtension. With the all-supported entry every row
        /// passes. Otherwise plain folders pass, ESRI grids pass only at index 1, TINs only at
        /// index 2 and file geodatabases only at index 3, and every other type fails.
        /// </summary>
        private bool FilterFolder(FileItem item)
        {
            if (FileTypeSelectedIndex == SupportedFileTypes.AllSupportedIndex) return true;
            switch(item.Type)
            {
                case FileType.Folder:
                    return true;
                case FileType.EsriRaster:
                    return FileTypeSelectedIndex == 1;
                case FileType.EsriTin:
                    return FileTypeSelectedIndex == 2;
                case FileType.FileGdb:
                    return FileTypeSelectedIndex == 3;
            }
            return false;
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer container that owns the image lists; Dispose releases it with the form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Panel pBottom;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.Button bCancel;
        private System.Windows.Forms.Button OK;
        private System.Windows.Forms.ImageList ilSmall;
        private System.Windows.Forms.ImageList ilLarge;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView lvFiles;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.TextBox tbFileName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton tsbUp;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButton1;
        private System.Windows.Forms.ToolStripMenuItem tsmiLargeIcons;
        private System.Windows.Forms.ToolStripMenuItem tsmiList;
        private System.Windows.Forms.ToolStripMenuItem tsmiDetails;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripLabel toolStripLabelFilter;
        private System.Windows.Forms.ToolStripComboBox cbFileType;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripTextBox tbPath;
        private System.Windows.Forms.ToolStrip toolStripSave;
        private System.Windows.Forms.ToolStripButton tsbNewFolder;
        private System.Windows.Forms.ToolStripButton tsbNewFileGdb;
        private OBRITRA.ShellTreeView stvFolders;

        /// <summary>
        /// Disposes the designer components, then the form and its controls, among them the tool
        /// strip hosts whose finalizers the constructor suppressed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: creates and places the controls, loads the image strips from resources,
        /// and wires the events the handlers above rely on, such as SelectedItem, Shown, FormClosed
        /// and the list's key, click and selection events. The file name box starts read-only and
        /// the save tool strip starts hidden until Save changes them.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ValbeLix));
            this.pBottom = new System.Windows.Forms.Panel();
            this.tbFileName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.bCancel = new System.Windows.Forms.Button();
            this.OK = new System.Windows.Forms.Button();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.stvFolders = new OBRITRA.ShellTreeView();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lvFiles = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.ilLarge = new System.Windows.Forms.ImageList(this.components);
            this.ilSmall = new System.Windows.Forms.ImageList(this.components);
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.tsbUp = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.tbPath = new System.Windows.Forms.ToolStripTextBox();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
            this.tsmiLargeIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiList = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripLabelFilter = new System.Windows.Forms.ToolStripLabel();
            this.cbFileType = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripSave = new System.Windows.Forms.ToolStrip();
            this.tsbNewFolder = new System.Windows.Forms.ToolStripButton();
            this.tsbNewFileGdb = new System.Windows.Forms.ToolStripButton();
            this.pBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.toolStripSave.SuspendLayout();
            this.SuspendLayout();
            // 
            // pBottom
            // 
            this.pBottom.Controls.Add(this.tbFileName);
            this.pBottom.Controls.Add(this.label2);
            this.pBottom.Controls.Add(this.bCancel);
            this.pBottom.Controls.Add(this.OK);
            this.pBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pBottom.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pBottom.Location = new System.Drawing.Point(0, 320);
            this.pBottom.Name = "pBottom";
            this.pBottom.Size = new System.Drawing.Size(844, 81);
            this.pBottom.TabIndex = 1;
            // 
            // tbFileName
            // 
            this.tbFileName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tbFileName.Location = new System.Drawing.Point(208, 16);
            this.tbFileName.Name = "tbFileName";
            this.tbFileName.ReadOnly = true;
            this.tbFileName.Size = new System.Drawing.Size(624, 21);
            this.tbFileName.TabIndex = 5;
            // 
            // label2
            // 
            this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(137, 19);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(53, 13);
            this.label2.TabIndex = 4;
            this.label2.Text = "File Name";
            // 
            // bCancel
            // 
            this.bCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.bCancel.Location = new System.Drawing.Point(757, 46);
            this.bCancel.Name = "bCancel";
            this.bCancel.Size = new System.Drawing.Size(75, 23);
            this.bCancel.TabIndex = 3;
            this.bCancel.Text = "Cancel";
            this.bCancel.UseVisualStyleBackColor = true;
            // 
            // OK
            // 
            this.OK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OK.Location = new System.Drawing.Point(673, 46);
            this.OK.Name = "OK";
            this.OK.Size = new System.Drawing.Size(75, 23);
            this.OK.TabIndex = 2;
            this.OK.Text = "OK";
            this.OK.UseVisualStyleBackColor = true;
            this.OK.Click += new System.EventHandler(this.OK_Click);
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 31);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.stvFolders);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.panel2);
            this.splitContainer1.Size = new System.Drawing.Size(844, 289);
            this.splitContainer1.SplitterDistance = 245;
            this.splitContainer1.TabIndex = 0;
            // 
            // stvFolders
            // 
            this.stvFolders.Dock = System.Windows.Forms.DockStyle.Fill;
            this.stvFolders.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.stvFolders.Location = new System.Drawing.Point(0, 0);
            this.stvFolders.Margin = new System.Windows.Forms.Padding(4);
            this.stvFolders.Name = "stvFolders";
            this.stvFolders.Size = new System.Drawing.Size(245, 289);
            this.stvFolders.TabIndex = 1;
            this.stvFolders.SelectedItem += new OBRITRA.ShellTreeView.SelectedItemDelegate(this.stvFolders_SelectedItem);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lvFiles);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(595, 289);
            this.panel2.TabIndex = 1;
            // 
            // lvFiles
            // 
            this.lvFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            this.lvFiles.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvFiles.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lvFiles.HideSelection = false;
            this.lvFiles.LargeImageList = this.ilLarge;
            this.lvFiles.Location = new System.Drawing.Point(0, 0);
            this.lvFiles.MultiSelect = false;
            this.lvFiles.Name = "lvFiles";
            this.lvFiles.Size = new System.Drawing.Size(595, 289);
            this.lvFiles.SmallImageList = this.ilSmall;
            this.lvFiles.TabIndex = 0;
            this.lvFiles.UseCompatibleStateImageBehavior = false;
            this.lvFiles.View = System.Windows.Forms.View.Details;
            this.lvFiles.SelectedIndexChanged += new System.EventHandler(this.lvFiles_SelectedIndexChanged);
            this.lvFiles.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvFiles_KeyPress);
            this.lvFiles.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvFiles_MouseDoubleClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Name";
            this.columnHeader1.Width = 240;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Size";
            this.columnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.columnHeader2.Width = 100;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Date Modified";
            this.columnHeader3.Width = 200;
            // 
            // ilLarge
            // 
            this.ilLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.ilLarge.ImageSize = new System.Drawing.Size(32, 32);
            this.ilLarge.Images.AddStrip((System.Drawing.Image)(resources.GetObject("ilLarge.ImageStrip")));
            this.ilLarge.TransparentColor = System.Drawing.Color.Transparent;
            this.ilLarge.Images.SetKeyName(0, "ettv-32x32-a.png");
            this.ilLarge.Images.SetKeyName(1, "ettv-32x32-b.png");
            this.ilLarge.Images.SetKeyName(2, "");
            this.ilLarge.Images.SetKeyName(3, "");
            this.ilLarge.Images.SetKeyName(4, "");
            this.ilLarge.Images.SetKeyName(5, "");
            this.ilLarge.Images.SetKeyName(6, "tin1_large.bmp");
            this.ilLarge.Images.SetKeyName(7, "gdb4.png");
            this.ilLarge.Images.SetKeyName(8, "ShowAll.png");
            // 
            // ilSmall
            // 
            this.ilSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.ilSmall.Images.AddStrip((System.Drawing.Image)(resources.GetObject("ilSmall.ImageStrip")));
            this.ilSmall.TransparentColor = System.Drawing.Color.Transparent;
            this.ilSmall.Images.SetKeyName(0, "points16.png");
            this.ilSmall.Images.SetKeyName(1, "polylines16.png");
            this.ilSmall.Images.SetKeyName(2, "polygons16.png");
            this.ilSmall.Images.SetKeyName(3, "ettv-16x16-b.png");
            this.ilSmall.Images.SetKeyName(4, "raster_image16.png");
            this.ilSmall.Images.SetKeyName(5, "raster_surface16.png");
            this.ilSmall.Images.SetKeyName(6, "tin1.bmp");
            this.ilSmall.Images.SetKeyName(7, "gdb4.png");
            this.ilSmall.Images.SetKeyName(8, "ShowAll.png");
            // 
            // toolStrip1
            // 
            this.toolStrip1.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbUp,
            this.toolStripSeparator3,
            this.tbPath,
            this.toolStripSeparator2,
            this.toolStripDropDownButton1,
            this.toolStripSeparator1,
            this.toolStripLabelFilter,
            this.cbFileType});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(844, 31);
            this.toolStrip1.TabIndex = 2;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // tsbUp
            // 
            this.tsbUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbUp.Image = ((System.Drawing.Image)(resources.GetObject("tsbUp.Image")));
            this.tsbUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbUp.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbUp.Name = "tsbUp";
            this.tsbUp.Size = new System.Drawing.Size(28, 28);
            this.tsbUp.Text = "One Level Up";
            this.tsbUp.Click += new System.EventHandler(this.tsbUp_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 31);
            // 
            // tbPath
            // 
            this.tbPath.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.tbPath.Name = "tbPath";
            this.tbPath.Size = new System.Drawing.Size(400, 31);
            this.tbPath.Enter += new System.EventHandler(this.tbPath_Enter);
            this.tbPath.Leave += new System.EventHandler(this.tbPath_Leave);
            this.tbPath.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tbPath_KeyUp);
            this.tbPath.Click += new System.EventHandler(this.tbPath_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 31);
            // 
            // toolStripDropDownButton1
            // 
            this.toolStripDropDownButton1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiLargeIcons,
            this.tsmiList,
            this.tsmiDetails});
            this.toolStripDropDownButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButton1.Image")));
            this.toolStripDropDownButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.toolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButton1.Name = "toolStripDropDownButton1";
            this.toolStripDropDownButton1.Size = new System.Drawing.Size(69, 28);
            this.toolStripDropDownButton1.Text = "View";
            // 
            // tsmiLargeIcons
            // 
            this.tsmiLargeIcons.Name = "tsmiLargeIcons";
            this.tsmiLargeIcons.Size = new System.Drawing.Size(136, 22);
            this.tsmiLargeIcons.Text = "Large icons";
            this.tsmiLargeIcons.Click += new System.EventHandler(this.tsmiLargeIcons_Click);
            // 
            // tsmiList
            // 
            this.tsmiList.Name = "tsmiList";
            this.tsmiList.Size = new System.Drawing.Size(136, 22);
            this.tsmiList.Text = "List";
            this.tsmiList.Click += new System.EventHandler(this.tsmiList_Click);
            // 
            // tsmiDetails
            // 
            this.tsmiDetails.Checked = true;
            this.tsmiDetails.CheckState = System.Windows.Forms.CheckState.Checked;
            this.tsmiDetails.Name = "tsmiDetails";
            this.tsmiDetails.Size = new System.Drawing.Size(136, 22);
            this.tsmiDetails.Text = "Details view";
            this.tsmiDetails.Click += new System.EventHandler(this.tsmiDetails_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 31);
            // 
            // toolStripLabelFilter
            // 
            this.toolStripLabelFilter.Name = "toolStripLabelFilter";
            this.toolStripLabelFilter.Size = new System.Drawing.Size(36, 28);
            this.toolStripLabelFilter.Text = "Filter:";
            // 
            // cbFileType
            // 
            this.cbFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbFileType.DropDownWidth = 400;
            this.cbFileType.Name = "cbFileType";
            this.cbFileType.Size = new System.Drawing.Size(200, 31);
            this.cbFileType.SelectedIndexChanged += new System.EventHandler(this.cbFileType_SelectedIndexChanged);
            // 
            // toolStripSave
            // 
            this.toolStripSave.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbNewFolder,
            this.tsbNewFileGdb});
            this.toolStripSave.Location = new System.Drawing.Point(0, 31);
            this.toolStripSave.Name = "toolStripSave";
            this.toolStripSave.Size = new System.Drawing.Size(844, 25);
            this.toolStripSave.TabIndex = 3;
            this.toolStripSave.Text = "toolStrip2";
            this.toolStripSave.Visible = false;
            // 
            // tsbNewFolder
            // 
            this.tsbNewFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbNewFolder.Image = ((System.Drawing.Image)(resources.GetObject("tsbNewFolder.Image")));
            this.tsbNewFolder.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbNewFolder.Name = "tsbNewFolder";
            this.tsbNewFolder.Size = new System.Drawing.Size(71, 22);
            this.tsbNewFolder.Text = "New Folder";
            this.tsbNewFolder.Click += new System.EventHandler(this.tsbNewFolder_Click);
            // 
            // tsbNewFileGdb
            // 
            this.tsbNewFileGdb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbNewFileGdb.Image = ((System.Drawing.Image)(resources.GetObject("tsbNewFileGdb.Image")));
            this.tsbNewFileGdb.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbNewFileGdb.Name = "tsbNewFileGdb";
            this.tsbNewFileGdb.Size = new System.Drawing.Size(127, 22);
            this.tsbNewFileGdb.Text = "New File Geodatabase";
            this.tsbNewFileGdb.Click += new System.EventHandler(this.tsbNewFileGdb_Click);
            // 
            // ValbeLix
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.bCancel;
            this.ClientSize = new System.Drawing.Size(844, 401);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.toolStripSave);
            this.Controls.Add(this.toolStrip1);
            this.Controls.Add(this.pBottom);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.Name = "ValbeLix";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Open Layer";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ValbeLix_FormClosed);
            this.Shown += new System.EventHandler(this.OpenLayerDialog_Shown);
            this.pBottom.ResumeLayout(false);
            this.pBottom.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.toolStripSave.ResumeLayout(false);
            this.toolStripSave.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
