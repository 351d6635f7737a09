using System.Windows.Forms;
namespace GarteMex
{
    partial class EtHistoryViewForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tvHistory = new TreeView();
            this.contextMenuInputOutput = new ContextMenuStrip(this.components);
            this.miAddToMap = new ToolStripMenuItem();
            this.bCancel = new Button();
            this.bAddToMap = new Button();
            this.bDeleteAll = new Button();
            this.contextMenuFunction = new ContextMenuStrip(this.components);
            this.miDeleteFromHistory = new ToolStripMenuItem();
            this.contextMenuInputOutput.SuspendLayout();
            this.contextMenuFunction.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvHistory
            // 
            this.tvHistory.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right)));
            this.tvHistory.Location = new System.Drawing.Point(12, 12);
            this.tvHistory.Name = "tvHistory";
            this.tvHistory.Size = new System.Drawing.Size(576, 340);
            this.tvHistory.TabIndex = 0;
            this.tvHistory.AfterSelect += new TreeViewEventHandler(this.tvHistory_AfterSelect);
            this.tvHistory.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.tvHistory_NodeMouseClick);
            // 
            // contextMenuInputOutput
            // 
            this.contextMenuInputOutput.Items.AddRange(new ToolStripItem[] {
            this.miAddToMap});
            this.contextMenuInputOutput.Name = "contextMenu";
            this.contextMenuInputOutput.Size = new System.Drawing.Size(138, 26);
            // 
            // miAddToMap
            // 
            this.miAddToMap.Name = "miAddToMap";
            this.miAddToMap.Size = new System.Drawing.Size(137, 22);
            this.miAddToMap.Text = "Add to map";
            this.miAddToMap.Click += new System.EventHandler(this.bAddToMap_Click);
            // 
            // bCancel
            // 
            this.bCancel.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.bCancel.DialogResult = DialogResult.Cancel;
            this.bCancel.Location = new System.Drawing.Point(513, 358);
            this.bCancel.Name = "bCancel";
            this.bCancel.Size = new System.Drawing.Size(75, 23);
            this.bCancel.TabIndex = 1;
            this.bCancel.Text = "Close";
            this.bCancel.UseVisualStyleBackColor = true;
            // 
            // bAddToMap
            // 
            this.bAddToMap.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.bAddToMap.Location = new System.Drawing.Point(432, 358);
            this.bAddToMap.Name = "bAddToMap";
            this.bAddToMap.Size = new System.Drawing.Size(75, 23);
            this.bAddToMap.TabIndex = 2;
            this.bAddToMap.Text = "Add to Map";
            this.bAddToMap.UseVisualStyleBackColor = true;
            this.bAddToMap.Click += new System.EventHandler(this.bAddToMap_Click);
            // 
            // bDeleteAll
            // 
            this.bDeleteAll.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
            this.bDeleteAll.Location = new System.Drawing.Point(12, 358);
            this.bDeleteAll.Name = "bDeleteAll";
            this.bDeleteAll.Size = new System.Drawing.Size(79, 23);
            this.bDeleteAll.TabIndex = 3;
            this.bDeleteAll.Text = "Clear History";
            this.bDeleteAll.UseVisualStyleBackColor = true;
            this.bDeleteAll.Click += new System.EventHandler(this.bDeleteAll_Click);
            // 
            // contextMenuFunction
            // 
            this.contextMenuFunction.Items.AddRange(new ToolStripItem[] {
            this.miDeleteFromHistory});
            this.contextMenuFunction.Name = "contextMenuFunction";
            this.contextMenuFunction.Size = new System.Drawing.Size(176, 26);
            // 
            // miDeleteFromHistory
            // 
            this.miDeleteFromHistory.Name = "miDeleteFromHistory";
            this.miDeleteFromHistory.Size = new System.Drawing.Size(175, 22);
            this.miDeleteFromHistory.Text = "Delete from history";
            this.miDeleteFromHistory.Click += new System.EventHandler(this.miDeleteFromHistory_Click);
            // 
            // EtHistoryViewForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(600, 393);
            this.Controls.Add(this.bDeleteAll);
            this.Controls.Add(this.bAddToMap);
            this.Controls.Add(this.bCancel);
            this.Controls.Add(this.tvHistory);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(281, 289);
            this.Name = "EtHistoryViewForm";
            this.ShowInTaskbar = false;
            this.Text = "VelriVan History";
            this.FormClosed += new FormClosedEventHandler(this.EtHistoryViewForm_FormClosed);
            this.contextMenuInputOutput.ResumeLayout(false);
            this.contextMenuFunction.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private TreeView tvHistory;
        private Button bCancel;
        private ContextMenuStrip contextMenuInputOutput;
        private ToolStripMenuItem miAddToMap;
        private Button bAddToMap;
        private Button bDeleteAll;
        private ContextMenuStrip contextMenuFunction;
        private ToolStripMenuItem miDeleteFromHistory;
    }
}
