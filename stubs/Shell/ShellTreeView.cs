// Stand-in for the shell folder tree control the file dialog shows on its left: a TreeView of the
// file system's folders (loaded a level at a time as nodes open) in place of the Windows shell
// namespace. Selecting a node, by the user or through SetPath/OpenSubfolder/OneLevelUp, raises
// SelectedItem with the folder's ShellItem.
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Shell;

namespace OBRITRA
{
    public class ShellTreeView : TreeView
    {
        public delegate void SelectedItemDelegate(object sender, ShellTreeViewEventArgs e);

        public class ShellTreeViewEventArgs : EventArgs
        {
            public ShellTreeViewEventArgs(ShellItem selectedShellItem)
            {
                SelectedShellItem = selectedShellItem;
            }

            public ShellItem SelectedShellItem { get; private set; }
        }

        public event SelectedItemDelegate SelectedItem;

        /// <summary>Folders it rejects are left out of the tree.</summary>
        public Predicate<ShellItem> Filter { get; set; }

        public ShellItem SelectedShellItem { get { return SelectedNode == null ? null : (ShellItem)SelectedNode.Tag; } }

        public ShellTreeView()
        {
            HideSelection = false;
            // The tree opens on the user's home folder, as the shell tree opens on the desktop.
            SetPath(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile));
        }

        /// <summary>
        /// Selects the folder at path, opening the nodes above it. A path that is no folder selects
        /// the nearest existing folder above it; with none, DirectoryNotFoundException is thrown.
        /// An empty path selects the home folder the tree opens on.
        /// </summary>
        public void SetPath(string path)
        {
            if (path == "") path = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
            string folder = Path.GetFullPath(path.Replace('\\', Path.DirectorySeparatorChar));
            while (folder != null && !Directory.Exists(folder)) folder = Path.GetDirectoryName(folder);
            if (folder == null) throw new DirectoryNotFoundException(path);

            string root = Path.GetPathRoot(folder);
            TreeNode node = Nodes.Cast<TreeNode>().FirstOrDefault(n => ((ShellItem)n.Tag).Path == root);
            if (node == null) node = AddNode(Nodes, new ShellItem(root));

            string current = root;
            foreach (string part in folder.Substring(root.Length).Split(new[] { Path.DirectorySeparatorChar }, StringSplitOptions.RemoveEmptyEntries))
            {
                current = Path.Combine(current, part);
                LoadChildren(node);
                TreeNode child = node.Nodes.Cast<TreeNode>().FirstOrDefault(n => ((ShellItem)n.Tag).Path == current);
                node = child ?? AddNode(node.Nodes, new ShellItem(current));
                node.Parent.Expand();
            }
            SelectedNode = node;
        }

        public void OpenSubfolder(string pidl)
        {
            SetPath(pidl);
        }

        public void OneLevelUp()
        {
            if (SelectedNode != null && SelectedNode.Parent != null) SelectedNode = SelectedNode.Parent;
        }

        /// <summary>Reloads the subfolders of the selected folder.</summary>
        public void UpdateCurrentFolder()
        {
            if (SelectedNode == null) return;
            SelectedNode.Nodes.Clear();
            SelectedNode.Nodes.Add(new TreeNode());
            LoadChildren(SelectedNode);
        }

        protected override void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            LoadChildren(e.Node);
            base.OnBeforeExpand(e);
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            SelectedItem?.Invoke(this, new ShellTreeViewEventArgs(SelectedShellItem));
        }

        private static TreeNode AddNode(TreeNodeCollection nodes, ShellItem item)
        {
            TreeNode node = new TreeNode(item.DisplayName) { Tag = item };
            // An empty child marks a node whose subfolders are not loaded yet; it also shows the
            // expand button.
            node.Nodes.Add(new TreeNode());
            nodes.Add(node);
            return node;
        }

        private void LoadChildren(TreeNode node)
        {
            if (node.Nodes.Count != 1 || node.Nodes[0].Tag != null) return;
            node.Nodes.Clear();
            try
            {
                foreach (ShellItem sub in ((ShellItem)node.Tag).GetSubFolders(CancellationToken.None))
                {
                    if (Filter == null || Filter(sub)) AddNode(node.Nodes, sub);
                }
            }
            catch (UnauthorizedAccessException)
            {
            }
            catch (IOException)
            {
            }
        }
    }
}
