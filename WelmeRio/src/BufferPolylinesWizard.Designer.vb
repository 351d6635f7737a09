<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BufferPolylinesWizard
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BufferPolylinesWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.opSide2 = New System.Windows.Forms.RadioButton()
        Me.opSide0 = New System.Windows.Forms.RadioButton()
        Me.opSide1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opFlat = New System.Windows.Forms.RadioButton()
        Me.opRound = New System.Windows.Forms.RadioButton()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.panDissolve = New System.Windows.Forms.Panel()
        Me.lstOptions = New System.Windows.Forms.ListBox()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.chkMulti = New System.Windows.Forms.CheckBox()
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
        Me.chkDissolve = New System.Windows.Forms.CheckBox()
        Me.txtBufferDistance = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbFields = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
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
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.panDissolve.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = App.StringTable.Lookup(44971)
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(305, 546)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.panDissolve)
        Me.TabPage1.Controls.Add(Me.chkDissolve)
        Me.TabPage1.Controls.Add(Me.txtBufferDistance)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.cmbFields)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = App.StringTable.Lookup(21497)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(297, 520)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = App.StringTable.Lookup(44984)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.opSide2)
        Me.GroupBox2.Controls.Add(Me.opSide0)
        Me.GroupBox2.Controls.Add(Me.opSide1)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 236)
        Me.GroupBox2.Name = App.StringTable.Lookup(15488)
        Me.GroupBox2.Size = New System.Drawing.Size(254, 46)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = App.StringTable.Lookup(100213)
        '
        'opSide2
        '
        Me.opSide2.AutoSize = True
        Me.opSide2.Location = New System.Drawing.Point(136, 20)
        Me.opSide2.Name = App.StringTable.Lookup(78698)
        Me.opSide2.Size = New System.Drawing.Size(50, 17)
        Me.opSide2.TabIndex = 36
        Me.opSide2.Text = App.StringTable.Lookup(78713)
        Me.opSide2.UseVisualStyleBackColor = True
        '
        'opSide0
        '
        Me.opSide0.AutoSize = True
        Me.opSide0.Checked = True
        Me.opSide0.Location = New System.Drawing.Point(7, 20)
        Me.opSide0.Name = App.StringTable.Lookup(78748)
        Me.opSide0.Size = New System.Drawing.Size(47, 17)
        Me.opSide0.TabIndex = 34
        Me.opSide0.TabStop = True
        Me.opSide0.Text = App.StringTable.Lookup(78763)
        Me.opSide0.UseVisualStyleBackColor = True
        '
        'opSide1
        '
        Me.opSide1.AutoSize = True
        Me.opSide1.Location = New System.Drawing.Point(76, 20)
        Me.opSide1.Name = App.StringTable.Lookup(78724)
        Me.opSide1.Size = New System.Drawing.Size(43, 17)
        Me.opSide1.TabIndex = 35
        Me.opSide1.Text = App.StringTable.Lookup(78739)
        Me.opSide1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opFlat)
        Me.GroupBox1.Controls.Add(Me.opRound)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 185)
        Me.GroupBox1.Name = App.StringTable.Lookup(15213)
        Me.GroupBox1.Size = New System.Drawing.Size(254, 45)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = App.StringTable.Lookup(100252)
        '
        'opFlat
        '
        Me.opFlat.AutoSize = True
        Me.opFlat.Location = New System.Drawing.Point(136, 19)
        Me.opFlat.Name = App.StringTable.Lookup(100305)
        Me.opFlat.Size = New System.Drawing.Size(42, 17)
        Me.opFlat.TabIndex = 32
        Me.opFlat.Text = App.StringTable.Lookup(100318)
        Me.opFlat.UseVisualStyleBackColor = True
        '
        'opRound
        '
        Me.opRound.AutoSize = True
        Me.opRound.Checked = True
        Me.opRound.Location = New System.Drawing.Point(7, 19)
        Me.opRound.Name = App.StringTable.Lookup(100327)
        Me.opRound.Size = New System.Drawing.Size(57, 17)
        Me.opRound.TabIndex = 31
        Me.opRound.TabStop = True
        Me.opRound.Text = App.StringTable.Lookup(100342)
        Me.opRound.UseVisualStyleBackColor = True
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(115, 118)
        Me.lblUnits.Name = App.StringTable.Lookup(45038)
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 29
        Me.lblUnits.Text = App.StringTable.Lookup(45055)
        '
        'panDissolve
        '
        Me.panDissolve.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panDissolve.Controls.Add(Me.lstOptions)
        Me.panDissolve.Controls.Add(Me.lstFields)
        Me.panDissolve.Controls.Add(Me.chkMulti)
        Me.panDissolve.Controls.Add(Me.Label6)
        Me.panDissolve.Controls.Add(Me.pFlexGrid)
        Me.panDissolve.Controls.Add(Me.cmd4)
        Me.panDissolve.Controls.Add(Me.cmd3)
        Me.panDissolve.Controls.Add(Me.cmbDisFields)
        Me.panDissolve.Controls.Add(Me.Label5)
        Me.panDissolve.Controls.Add(Me.cmd1)
        Me.panDissolve.Controls.Add(Me.lst2)
        Me.panDissolve.Location = New System.Drawing.Point(20, 311)
        Me.panDissolve.Name = App.StringTable.Lookup(45987)
        Me.panDissolve.Size = New System.Drawing.Size(254, 314)
        Me.panDissolve.TabIndex = 28
        Me.panDissolve.Visible = False
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font(App.StringTable.Lookup(17628), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(136, 182)
        Me.lstOptions.Name = App.StringTable.Lookup(51373)
        Me.lstOptions.Size = New System.Drawing.Size(43, 16)
        Me.lstOptions.TabIndex = 38
        Me.lstOptions.Visible = False
        '
        'lstFields
        '
        Me.lstFields.Font = New System.Drawing.Font(App.StringTable.Lookup(17628), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 12
        Me.lstFields.Location = New System.Drawing.Point(136, 205)
        Me.lstFields.Name = App.StringTable.Lookup(17483)
        Me.lstFields.Size = New System.Drawing.Size(43, 16)
        Me.lstFields.TabIndex = 39
        Me.lstFields.Visible = False
        '
        'chkMulti
        '
        Me.chkMulti.AutoSize = True
        Me.chkMulti.Location = New System.Drawing.Point(3, 289)
        Me.chkMulti.Name = App.StringTable.Lookup(54785)
        Me.chkMulti.Size = New System.Drawing.Size(144, 17)
        Me.chkMulti.TabIndex = 37
        Me.chkMulti.Text = App.StringTable.Lookup(54802)
        Me.chkMulti.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 127)
        Me.Label6.Name = App.StringTable.Lookup(15938)
        Me.Label6.Size = New System.Drawing.Size(147, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = App.StringTable.Lookup(52502)
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.PairedField})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font(App.StringTable.Lookup(17628), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(3, 143)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = App.StringTable.Lookup(51567)
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.pFlexGrid.Size = New System.Drawing.Size(248, 140)
        Me.pFlexGrid.TabIndex = 35
        '
        'Column1
        '
        Me.Column1.HeaderText = App.StringTable.Lookup(51586)
        Me.Column1.Name = App.StringTable.Lookup(51597)
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = App.StringTable.Lookup(51612)
        Me.Column2.Name = App.StringTable.Lookup(51631)
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 80
        '
        'PairedField
        '
        Me.PairedField.HeaderText = App.StringTable.Lookup(51646)
        Me.PairedField.Name = App.StringTable.Lookup(51671)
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
        Me.cmd4.Font = New System.Drawing.Font(App.StringTable.Lookup(14961), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd4.Image = App.ButtonImages.down1
        Me.cmd4.Location = New System.Drawing.Point(226, 74)
        Me.cmd4.Name = App.StringTable.Lookup(53525)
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
        Me.cmd3.Font = New System.Drawing.Font(App.StringTable.Lookup(14961), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd3.Image = App.ButtonImages.up1
        Me.cmd3.Location = New System.Drawing.Point(226, 98)
        Me.cmd3.Name = App.StringTable.Lookup(53534)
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
        Me.cmbDisFields.Name = App.StringTable.Lookup(46010)
        Me.cmbDisFields.Size = New System.Drawing.Size(226, 21)
        Me.cmbDisFields.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 7)
        Me.Label5.Name = App.StringTable.Lookup(15326)
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = App.StringTable.Lookup(54853)
        '
        'cmd1
        '
        Me.cmd1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd1.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1.Enabled = False
        Me.cmd1.Font = New System.Drawing.Font(App.StringTable.Lookup(14961), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1.Image = App.ButtonImages.delete
        Me.cmd1.Location = New System.Drawing.Point(226, 49)
        Me.cmd1.Name = App.StringTable.Lookup(46100)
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
        Me.lst2.Font = New System.Drawing.Font(App.StringTable.Lookup(14961), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst2.ItemHeight = 14
        Me.lst2.Location = New System.Drawing.Point(3, 50)
        Me.lst2.Name = App.StringTable.Lookup(46109)
        Me.lst2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst2.Size = New System.Drawing.Size(222, 74)
        Me.lst2.TabIndex = 28
        '
        'chkDissolve
        '
        Me.chkDissolve.AutoSize = True
        Me.chkDissolve.Location = New System.Drawing.Point(20, 288)
        Me.chkDissolve.Name = App.StringTable.Lookup(54898)
        Me.chkDissolve.Size = New System.Drawing.Size(102, 17)
        Me.chkDissolve.TabIndex = 27
        Me.chkDissolve.Text = App.StringTable.Lookup(54921)
        Me.chkDissolve.UseVisualStyleBackColor = True
        '
        'txtBufferDistance
        '
        Me.txtBufferDistance.Location = New System.Drawing.Point(20, 111)
        Me.txtBufferDistance.Name = App.StringTable.Lookup(54954)
        Me.txtBufferDistance.Size = New System.Drawing.Size(87, 20)
        Me.txtBufferDistance.TabIndex = 21
        Me.txtBufferDistance.Text = App.StringTable.Lookup(7799)
        Me.txtBufferDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 142)
        Me.Label4.Name = App.StringTable.Lookup(15376)
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = App.StringTable.Lookup(54989)
        '
        'cmbFields
        '
        Me.cmbFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFields.FormattingEnabled = True
        Me.cmbFields.Location = New System.Drawing.Point(20, 158)
        Me.cmbFields.Name = App.StringTable.Lookup(55028)
        Me.cmbFields.Size = New System.Drawing.Size(225, 21)
        Me.cmbFields.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 95)
        Me.Label3.Name = App.StringTable.Lookup(17589)
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = App.StringTable.Lookup(55047)
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 69)
        Me.txtResult.Name = App.StringTable.Lookup(22467)
        Me.txtResult.Size = New System.Drawing.Size(225, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject(App.StringTable.Lookup(45089)), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(251, 66)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = App.StringTable.Lookup(45120)
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject(App.StringTable.Lookup(45139)), System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(251, 21)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = App.StringTable.Lookup(45178)
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 52)
        Me.Label2.Name = App.StringTable.Lookup(16912)
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = App.StringTable.Lookup(45205)
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 23)
        Me.cmbLay.Name = App.StringTable.Lookup(45230)
        Me.cmbLay.Size = New System.Drawing.Size(225, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 7)
        Me.Label1.Name = App.StringTable.Lookup(16810)
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = App.StringTable.Lookup(45243)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = App.StringTable.Lookup(21527)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(297, 520)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = App.StringTable.Lookup(25833)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = App.StringTable.Lookup(26093)
        Me.helpBrowser.Size = New System.Drawing.Size(291, 514)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 580)
        Me.cmdFinish.Name = App.StringTable.Lookup(45266)
        Me.cmdFinish.Size = New System.Drawing.Size(174, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = App.StringTable.Lookup(935)
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(186, 579)
        Me.cmdClose.Name = App.StringTable.Lookup(17929)
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = App.StringTable.Lookup(14275)
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 555)
        Me.labMessage.Name = App.StringTable.Lookup(45285)
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = App.StringTable.Lookup(45306)
        '
        'BufferPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(310, 604)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = App.StringTable.Lookup(100353)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = App.StringTable.Lookup(27021)
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents txtBufferDistance As System.Windows.Forms.TextBox
    Friend WithEvents chkDissolve As System.Windows.Forms.CheckBox
    Friend WithEvents panDissolve As System.Windows.Forms.Panel
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbDisFields As System.Windows.Forms.ComboBox
    Public WithEvents cmd4 As System.Windows.Forms.Button
    Public WithEvents cmd3 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents chkMulti As System.Windows.Forms.CheckBox
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedField As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents opSide2 As System.Windows.Forms.RadioButton
    Friend WithEvents opSide1 As System.Windows.Forms.RadioButton
    Friend WithEvents opSide0 As System.Windows.Forms.RadioButton
    Friend WithEvents opFlat As System.Windows.Forms.RadioButton
    Friend WithEvents opRound As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
