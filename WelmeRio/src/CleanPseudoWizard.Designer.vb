<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanPseudoWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanPseudoWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.panDissolve = New System.Windows.Forms.Panel()
        Me.lstOptions = New System.Windows.Forms.ListBox()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pFlexGrid = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PairedField = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmd4 = New System.Windows.Forms.Button()
        Me.cmd3 = New System.Windows.Forms.Button()
        Me.cmbDisFields = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmd1 = New System.Windows.Forms.Button()
        Me.lst2 = New System.Windows.Forms.ListBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.cmdInputLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.panDissolve.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(305, 437)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.panDissolve)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(297, 411)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = Global.App.StringTable.Lookup(44984)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'panDissolve
        '
        Me.panDissolve.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panDissolve.Controls.Add(Me.lstOptions)
        Me.panDissolve.Controls.Add(Me.lstFields)
        Me.panDissolve.Controls.Add(Me.Label6)
        Me.panDissolve.Controls.Add(Me.pFlexGrid)
        Me.panDissolve.Controls.Add(Me.cmd4)
        Me.panDissolve.Controls.Add(Me.cmd3)
        Me.panDissolve.Controls.Add(Me.cmbDisFields)
        Me.panDissolve.Controls.Add(Me.Label5)
        Me.panDissolve.Controls.Add(Me.cmd1)
        Me.panDissolve.Controls.Add(Me.lst2)
        Me.panDissolve.Location = New System.Drawing.Point(20, 95)
        Me.panDissolve.Name = "panDissolve"
        Me.panDissolve.Size = New System.Drawing.Size(271, 310)
        Me.panDissolve.TabIndex = 28
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(136, 182)
        Me.lstOptions.Name = "lstOptions"
        Me.lstOptions.Size = New System.Drawing.Size(43, 16)
        Me.lstOptions.TabIndex = 38
        Me.lstOptions.Visible = False
        '
        'lstFields
        '
        Me.lstFields.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 12
        Me.lstFields.Location = New System.Drawing.Point(136, 205)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(43, 16)
        Me.lstFields.TabIndex = 39
        Me.lstFields.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(147, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Define Result Tab Attributes"
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToDeleteRows = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.PairedField})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(3, 143)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = "pFlexGrid"
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.pFlexGrid.Size = New System.Drawing.Size(265, 140)
        Me.pFlexGrid.TabIndex = 35
        '
        'Column1
        '
        Me.Column1.HeaderText = "Field"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = Global.App.StringTable.Lookup(51612)
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 80
        '
        'PairedField
        '
        Me.PairedField.HeaderText = "Paired Field"
        Me.PairedField.Name = "PairedField"
        Me.PairedField.ReadOnly = True
        Me.PairedField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PairedField.Visible = False
        Me.PairedField.Width = 80
        '
        'cmd4
        '
        Me.cmd4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd4.BackColor = System.Drawing.SystemColors.Control
        Me.cmd4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd4.Enabled = False
        Me.cmd4.Font = New System.Drawing.Font("Lucida Sans Unicode", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd4.Image = Global.App.ButtonImages.down1
        Me.cmd4.Location = New System.Drawing.Point(243, 74)
        Me.cmd4.Name = "cmd4"
        Me.cmd4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd4.Size = New System.Drawing.Size(25, 25)
        Me.cmd4.TabIndex = 34
        Me.cmd4.UseVisualStyleBackColor = False
        '
        'cmd3
        '
        Me.cmd3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd3.BackColor = System.Drawing.SystemColors.Control
        Me.cmd3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd3.Enabled = False
        Me.cmd3.Font = New System.Drawing.Font("Lucida Sans Unicode", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd3.Image = Global.App.ButtonImages.up1
        Me.cmd3.Location = New System.Drawing.Point(243, 98)
        Me.cmd3.Name = "cmd3"
        Me.cmd3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd3.Size = New System.Drawing.Size(25, 25)
        Me.cmd3.TabIndex = 33
        Me.cmd3.UseVisualStyleBackColor = False
        '
        'cmbDisFields
        '
        Me.cmbDisFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDisFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisFields.FormattingEnabled = True
        Me.cmbDisFields.Location = New System.Drawing.Point(3, 23)
        Me.cmbDisFields.Name = "cmbDisFields"
        Me.cmbDisFields.Size = New System.Drawing.Size(243, 21)
        Me.cmbDisFields.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Dissolve Source Fields"
        '
        'cmd1
        '
        Me.cmd1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd1.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1.Enabled = False
        Me.cmd1.Font = New System.Drawing.Font("Lucida Sans Unicode", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1.Image = Global.App.ButtonImages.delete
        Me.cmd1.Location = New System.Drawing.Point(243, 49)
        Me.cmd1.Name = "cmd1"
        Me.cmd1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd1.Size = New System.Drawing.Size(25, 25)
        Me.cmd1.TabIndex = 30
        Me.cmd1.UseVisualStyleBackColor = False
        '
        'lst2
        '
        Me.lst2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst2.BackColor = System.Drawing.SystemColors.Window
        Me.lst2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst2.Font = New System.Drawing.Font("Lucida Sans Unicode", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst2.ItemHeight = 14
        Me.lst2.Location = New System.Drawing.Point(3, 50)
        Me.lst2.Name = "lst2"
        Me.lst2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst2.Size = New System.Drawing.Size(239, 74)
        Me.lst2.TabIndex = 28
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 69)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(242, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(268, 66)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"), System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(268, 21)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = "cmdInputLayer"
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = Global.App.StringTable.Lookup(45205)
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 23)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(242, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input Layer"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(297, 399)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Description"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(291, 393)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 471)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(174, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "てな"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(186, 470)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 446)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "labMessage"
        '
        'CleanPseudoWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(310, 495)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "CleanPseudoWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Clean Pseudo Nodes"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.panDissolve.ResumeLayout(False)
        Me.panDissolve.PerformLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdInputLayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents panDissolve As System.Windows.Forms.Panel
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbDisFields As System.Windows.Forms.ComboBox
    Public WithEvents cmd4 As System.Windows.Forms.Button
    Public WithEvents cmd3 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedField As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
