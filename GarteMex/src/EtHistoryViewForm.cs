/*
 * Shows a file of past function runs as a tree and lets the user pick one run's input or output
 * path, delete one run, or clear them all. The constructor builds the controls, restores the size
 * the last closed instance had, reads the file into historyItems (each item keeps its XmlNode) and
 * then builds one top node per run. Selecting a child node that holds a path stores it in
 * returnPath, and "Add to map" closes the dialog with OK so the caller can read ReturnPath. Each
 * deletion edits the XmlDocument, saves it to the same file, then rereads the file and rebuilds
 * the tree.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using System.IO;
using System.Xml;

namespace GarteMex
{
	/// <summary>
	/// Summary description for EtHistoryViewForm.
	/// </summary>
	public partial class EtHistoryViewForm : System.Windows.Forms.Form
    {
        #region Members

        /// <summary>
        /// Marks a child node as a path node (kept in its Tag) and says which of the parent run's
        /// paths it shows; top nodes hold the HistoryItem in Tag instead.
        /// </summary>
        private const int tagInput = 1, tagInput2 = 2, tagOutput = 3;
        /// <summary>
        /// Static, so it is shared by every instance; while it is Size.Empty the designer size is
        /// kept.
        /// </summary>
        static Size lastSize = Size.Empty;

        XmlDocument xml;
        string historyFileName;
        List<HistoryItem> historyItems;
        string returnPath;

        #endregion

        #region Properties

        public string ReturnPath
        {
            // Null until a path node has been selected; after that it is the last selected path,
            // or "" if that path was empty.
            get { return returnPath; }
        }

        #endregion

        #region Constructors

        public EtHistoryViewForm(string historyFile)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            RestoreSize();
            // Must run before PopulateTree, which reads historyItems.
            InitFromFile(historyFile);
            PopulateTree();
		}

        #endregion

        #region UI

        private void RestoreSize()
        {
            if (!lastSize.IsEmpty)
            {
                Size = lastSize;
            }
        }

        #endregion

        #region Data

        private void InitFromFile(string historyFile)
        {
            // These checks sit outside the try, so their ArgumentException reaches the caller as
            // is; a null name fails File.Exists and lands in the second one.
            if (historyFile == "")
                throw (new ArgumentException("historyFile cannot be empty!"));
            if (!File.Exists(historyFile))
                throw (new ArgumentException("Cannot find file: " + historyFile));

            historyFileName = historyFile;

            try
            {
                // read xml
                xml = new XmlDocument();
                xml.XmlResolver = null;
                xml.Load(historyFile);

                // re-init items
                XmlNode root = xml.FirstChild;
                historyItems = new List<HistoryItem>();
                // Each child of the first node is one run, named after its function (an XML name:
                // a name that is not one is stored encoded). A missing
                // attribute or a Success value that is not "True" or "False" throws here.
                foreach (XmlNode item in root.ChildNodes)
                {
                    historyItems.Add(new HistoryItem()
                    {
                        FunctionName = XmlConvert.DecodeName(item.Name),
                        Input1 = item.Attributes["Input"].Value,
                        Input2 = item.Attributes["Input2"].Value,
                        Output = item.Attributes["Output"].Value,
                        Success = Convert.ToBoolean(item.Attributes["Success"].Value),
                        Parameters = item.Attributes["Parameters"].Value,
                        Node = item
                    });
                }
            }
            catch
            {
                // Any failure while loading, such as malformed XML or a missing attribute, reaches
                // the caller as this FormatException.
                throw (new FormatException("History file is in invalid format!"));
            }
        }

        /// <summary>
        /// Each run gets five children: Input, Input 2, Parameters, Success and Output. Only the
        /// three path children get an int tag and the add-to-map menu; the run node gets the delete
        /// menu.
        /// </summary>
        private void PopulateTree()
        {
            // refreshes tvHistory with historyItems
            // use after data changed
            tvHistory.Nodes.Clear();

            foreach (HistoryItem h in historyItems)
            {
                TreeNode item = new TreeNode(h.FunctionName);
                TreeNode sub = item.Nodes.Add("Input: " + h.Input1);
                sub.Tag = tagInput;
                sub.ContextMenuStrip = contextMenuInputOutput;
                sub = item.Nodes.Add("Input 2: " + h.Input2);
                sub.Tag = tagInput2;
                sub.ContextMenuStrip = contextMenuInputOutput;
                item.Nodes.Add("Parameters: " + h.Parameters);
                item.Nodes.Add("Success: " + h.Success.ToString());
                sub = item.Nodes.Add("Output: " + h.Output);
                sub.Tag = tagOutput;
                sub.ContextMenuStrip = contextMenuInputOutput;
                item.Tag = h;
                item.ContextMenuStrip = contextMenuFunction;
                tvHistory.Nodes.Add(item);
            }
        }

        #endregion

        private bool IsAddToMapAllowed(TreeNode node)
        {
            if (node?.Tag is int tagType)
            {
                // A node with an int tag is always a child of a run node, so Parent is not null
                // here.
                HistoryItem parent = node.Parent.Tag as HistoryItem;
                string path;
                switch (tagType)
                {
                    case tagInput:
                        path = parent?.Input1;
                        break;
                    case tagInput2:
                        path = parent?.Input2;
                        break;
                    case tagOutput:
                        path = parent?.Output;
                        break;
                    default:
                        path = "";
                        break;
                }
                bool result = !String.IsNullOrEmpty(path);
                // Set as a side effect, so whichever node was checked last decides what ReturnPath
                // gives.
                returnPath = result ? path : "";
                return result;
            }
            return false;
        }

        private void DeleteNode(XmlNode node)
        {
            if (node == null) return;

            // Relies on the run nodes being direct children of the document's first node, the same
            // node InitFromFile reads.
            xml.FirstChild.RemoveChild(node);
            xml.Save(historyFileName);
            // Rereading the file rebuilds historyItems, so every HistoryItem.Node points into the
            // fresh document again.
            InitFromFile(historyFileName);
            PopulateTree();
        }

        private void DeleteAll()
        {
            // Replaces the whole document with an empty root, which InitFromFile then reads as
            // zero runs.
            xml.LoadXml("<root/>");
            xml.Save(historyFileName);
            InitFromFile(historyFileName);
            PopulateTree();
        }

            #region Events

            private void tvHistory_AfterSelect(object sender, TreeViewEventArgs e)
            {
                if (e.Node?.Tag != null)
                {
                    // Also refreshes returnPath for the selected node.
                    if (IsAddToMapAllowed(e.Node) == true)
                    {
                        bAddToMap.Enabled = true;
                        miAddToMap.Enabled = true;
                    }
                    else
                    {
                        bAddToMap.Enabled = false;
                        miAddToMap.Enabled = false;
                    }
                }
                else
                {
                    bAddToMap.Enabled = false;
                    miAddToMap.Enabled = false;
                }
            }

            private void miDeleteFromHistory_Click(object sender, EventArgs e)
            {
                // Null unless the selected node is a run node, and DeleteNode then does nothing.
                XmlNode node = (tvHistory.SelectedNode?.Tag as HistoryItem)?.Node;
                DeleteNode(node);
            }

            private void bDeleteAll_Click(object sender, EventArgs e)
            {
                if (MessageBox.Show("Clear all history?  Please confirm.", Application.ProductName,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    DeleteAll();
                }
            }

            private void tvHistory_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
            {
                // Selects the node for every mouse button, so a right-click menu acts on the
                // clicked node and AfterSelect updates the add-to-map state first.
                tvHistory.SelectedNode = e.Node;
            }

            private void bAddToMap_Click(object sender, EventArgs e)
            {
                // Setting DialogResult closes a modally shown form and returns OK.
                DialogResult = DialogResult.OK;
            }

            private void EtHistoryViewForm_FormClosed(object sender, FormClosedEventArgs e)
            {
                // Stores the outer size, which RestoreSize gives to the next instance.
                lastSize = Size;
            }

            #endregion
        }
}
