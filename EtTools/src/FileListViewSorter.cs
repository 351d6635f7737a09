/*
 * Rows are sorted through the FileItem each ListViewItem carries in its Tag; a row whose Tag is
 * not a FileItem makes the cast throw.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace GeoCore.Tools
{
    /// <summary>Orders the file dialog's rows: folders and geodatabases first, then by name.</summary>
    public class FileListViewSorter : IComparer
    {
        public int Compare(object x, object y)
        {
            FileItem a = (FileItem)((ListViewItem)x).Tag;
            FileItem b = (FileItem)((ListViewItem)y).Tag;
            // Comparing b's flag against a's puts true first: a folder against a plain file gives
            // -1.
            int byKind = IsFolder(b).CompareTo(IsFolder(a));
            return byKind != 0 ? byKind : string.Compare(a.Name, b.Name, StringComparison.CurrentCultureIgnoreCase);
        }

        private static bool IsFolder(FileItem item)
        {
            return item.Type == FileType.Folder || item.Type == FileType.FileGdb;
        }
    }
}
