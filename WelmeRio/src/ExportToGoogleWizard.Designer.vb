Imports App

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportToGoogleWizard
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportToGoogleWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtPrec = New System.Windows.Forms.TextBox()
        Me.lblPrec = New System.Windows.Forms.Label()
        Me.cmdSymbol = New System.Windows.Forms.Button()
        Me.lstSymbols = New System.Windows.Forms.ListView()
        Me.symbolImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.chkLabels = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLineWidth = New System.Windows.Forms.TextBox()
        Me.panLine = New System.Windows.Forms.Panel()
        Me.panFill = New System.Windows.Forms.Panel()
        Me.cmbLine = New System.Windows.Forms.ComboBox()
        Me.labLine = New System.Windows.Forms.Label()
        Me.cmbFill = New System.Windows.Forms.ComboBox()
        Me.labFill = New System.Windows.Forms.Label()
        Me.chkExtrude = New System.Windows.Forms.CheckBox()
        Me.cmbZType = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbZUnits = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opNone = New System.Windows.Forms.RadioButton()
        Me.opConst = New System.Windows.Forms.RadioButton()
        Me.txtZ = New System.Windows.Forms.TextBox()
        Me.opField = New System.Windows.Forms.RadioButton()
        Me.opZ = New System.Windows.Forms.RadioButton()
        Me.cmbZ = New System.Windows.Forms.ComboBox()
        Me.cmbTransp = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLabelField = New System.Windows.Forms.ComboBox()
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
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.panLine.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.tabWiz.Name = StringTable.Lookup(44971)
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(319, 539)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtPrec)
        Me.TabPage1.Controls.Add(Me.lblPrec)
        Me.TabPage1.Controls.Add(Me.cmdSymbol)
        Me.TabPage1.Controls.Add(Me.lstSymbols)
        Me.TabPage1.Controls.Add(Me.chkLabels)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtLineWidth)
        Me.TabPage1.Controls.Add(Me.panLine)
        Me.TabPage1.Controls.Add(Me.cmbLine)
        Me.TabPage1.Controls.Add(Me.labLine)
        Me.TabPage1.Controls.Add(Me.cmbFill)
        Me.TabPage1.Controls.Add(Me.labFill)
        Me.TabPage1.Controls.Add(Me.chkExtrude)
        Me.TabPage1.Controls.Add(Me.cmbZType)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.cmbZUnits)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.cmbTransp)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtDescription)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.cmbLabelField)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = StringTable.Lookup(21497)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(311, 513)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = StringTable.Lookup(44984)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtPrec
        '
        Me.txtPrec.Location = New System.Drawing.Point(249, 476)
        Me.txtPrec.Name = StringTable.Lookup(66152)
        Me.txtPrec.Size = New System.Drawing.Size(46, 20)
        Me.txtPrec.TabIndex = 43
        Me.txtPrec.Text = StringTable.Lookup(13310)
        Me.txtPrec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPrec
        '
        Me.lblPrec.AutoSize = True
        Me.lblPrec.Location = New System.Drawing.Point(8, 480)
        Me.lblPrec.Name = StringTable.Lookup(66167)
        Me.lblPrec.Size = New System.Drawing.Size(235, 13)
        Me.lblPrec.TabIndex = 42
        Me.lblPrec.Text = StringTable.Lookup(66182)
        '
        'cmdSymbol
        '
        Me.cmdSymbol.Location = New System.Drawing.Point(180, 441)
        Me.cmdSymbol.Name = StringTable.Lookup(67857)
        Me.cmdSymbol.Size = New System.Drawing.Size(125, 21)
        Me.cmdSymbol.TabIndex = 41
        Me.cmdSymbol.Text = StringTable.Lookup(67876)
        Me.cmdSymbol.UseVisualStyleBackColor = True
        '
        'lstSymbols
        '
        Me.lstSymbols.FullRowSelect = True
        Me.lstSymbols.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstSymbols.Location = New System.Drawing.Point(278, 444)
        Me.lstSymbols.MultiSelect = False
        Me.lstSymbols.Name = StringTable.Lookup(67885)
        Me.lstSymbols.Size = New System.Drawing.Size(23, 63)
        Me.lstSymbols.SmallImageList = Me.symbolImageList
        Me.lstSymbols.TabIndex = 40
        Me.lstSymbols.UseCompatibleStateImageBehavior = False
        Me.lstSymbols.View = System.Windows.Forms.View.Details
        Me.lstSymbols.Visible = False
        '
        'symbolImageList
        '
        Me.symbolImageList.ImageStream = CType(resources.GetObject(StringTable.Lookup(67906)), System.Windows.Forms.ImageListStreamer)
        Me.symbolImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.symbolImageList.Images.SetKeyName(0, StringTable.Lookup(67961))
        Me.symbolImageList.Images.SetKeyName(1, StringTable.Lookup(68002))
        Me.symbolImageList.Images.SetKeyName(2, StringTable.Lookup(68043))
        Me.symbolImageList.Images.SetKeyName(3, StringTable.Lookup(68076))
        Me.symbolImageList.Images.SetKeyName(4, StringTable.Lookup(68095))
        Me.symbolImageList.Images.SetKeyName(5, StringTable.Lookup(68116))
        Me.symbolImageList.Images.SetKeyName(6, StringTable.Lookup(68139))
        Me.symbolImageList.Images.SetKeyName(7, StringTable.Lookup(68164))
        Me.symbolImageList.Images.SetKeyName(8, StringTable.Lookup(68181))
        Me.symbolImageList.Images.SetKeyName(9, StringTable.Lookup(68208))
        Me.symbolImageList.Images.SetKeyName(10, StringTable.Lookup(68229))
        Me.symbolImageList.Images.SetKeyName(11, StringTable.Lookup(68258))
        '
        'chkLabels
        '
        Me.chkLabels.AutoSize = True
        Me.chkLabels.Location = New System.Drawing.Point(11, 444)
        Me.chkLabels.Name = StringTable.Lookup(68289)
        Me.chkLabels.Size = New System.Drawing.Size(90, 17)
        Me.chkLabels.TabIndex = 39
        Me.chkLabels.Text = StringTable.Lookup(68308)
        Me.chkLabels.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 410)
        Me.Label8.Name = StringTable.Lookup(15811)
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = StringTable.Lookup(68335)
        '
        'txtLineWidth
        '
        Me.txtLineWidth.Location = New System.Drawing.Point(104, 407)
        Me.txtLineWidth.Name = StringTable.Lookup(68356)
        Me.txtLineWidth.Size = New System.Drawing.Size(94, 20)
        Me.txtLineWidth.TabIndex = 37
        Me.txtLineWidth.Text = StringTable.Lookup(68381)
        Me.txtLineWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'panLine
        '
        Me.panLine.BackColor = System.Drawing.Color.Gray
        Me.panLine.Controls.Add(Me.panFill)
        Me.panLine.Location = New System.Drawing.Point(222, 344)
        Me.panLine.Name = StringTable.Lookup(68384)
        Me.panLine.Size = New System.Drawing.Size(50, 50)
        Me.panLine.TabIndex = 36
        '
        'panFill
        '
        Me.panFill.BackColor = System.Drawing.Color.Blue
        Me.panFill.Location = New System.Drawing.Point(2, 2)
        Me.panFill.Name = StringTable.Lookup(68399)
        Me.panFill.Size = New System.Drawing.Size(46, 46)
        Me.panFill.TabIndex = 37
        '
        'cmbLine
        '
        Me.cmbLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLine.FormattingEnabled = True
        Me.cmbLine.Location = New System.Drawing.Point(104, 373)
        Me.cmbLine.Name = StringTable.Lookup(68414)
        Me.cmbLine.Size = New System.Drawing.Size(94, 21)
        Me.cmbLine.TabIndex = 35
        '
        'labLine
        '
        Me.labLine.AutoSize = True
        Me.labLine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labLine.Location = New System.Drawing.Point(8, 376)
        Me.labLine.Name = StringTable.Lookup(68429)
        Me.labLine.Size = New System.Drawing.Size(57, 13)
        Me.labLine.TabIndex = 34
        Me.labLine.Text = StringTable.Lookup(68444)
        '
        'cmbFill
        '
        Me.cmbFill.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFill.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFill.FormattingEnabled = True
        Me.cmbFill.Location = New System.Drawing.Point(104, 344)
        Me.cmbFill.Name = StringTable.Lookup(68467)
        Me.cmbFill.Size = New System.Drawing.Size(94, 21)
        Me.cmbFill.TabIndex = 33
        '
        'labFill
        '
        Me.labFill.AutoSize = True
        Me.labFill.BackColor = System.Drawing.Color.Transparent
        Me.labFill.ForeColor = System.Drawing.SystemColors.WindowText
        Me.labFill.Location = New System.Drawing.Point(8, 349)
        Me.labFill.Name = StringTable.Lookup(68482)
        Me.labFill.Size = New System.Drawing.Size(49, 13)
        Me.labFill.TabIndex = 32
        Me.labFill.Text = StringTable.Lookup(68497)
        '
        'chkExtrude
        '
        Me.chkExtrude.AutoSize = True
        Me.chkExtrude.Location = New System.Drawing.Point(9, 319)
        Me.chkExtrude.Name = StringTable.Lookup(68520)
        Me.chkExtrude.Size = New System.Drawing.Size(118, 17)
        Me.chkExtrude.TabIndex = 31
        Me.chkExtrude.Text = StringTable.Lookup(68541)
        Me.chkExtrude.UseVisualStyleBackColor = True
        '
        'cmbZType
        '
        Me.cmbZType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZType.FormattingEnabled = True
        Me.cmbZType.Location = New System.Drawing.Point(208, 292)
        Me.cmbZType.Name = StringTable.Lookup(68578)
        Me.cmbZType.Size = New System.Drawing.Size(94, 21)
        Me.cmbZType.TabIndex = 30
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(161, 295)
        Me.Label7.Name = StringTable.Lookup(15871)
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = StringTable.Lookup(68595)
        '
        'cmbZUnits
        '
        Me.cmbZUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZUnits.FormattingEnabled = True
        Me.cmbZUnits.Location = New System.Drawing.Point(63, 292)
        Me.cmbZUnits.Name = StringTable.Lookup(68610)
        Me.cmbZUnits.Size = New System.Drawing.Size(77, 21)
        Me.cmbZUnits.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 295)
        Me.Label4.Name = StringTable.Lookup(15376)
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = StringTable.Lookup(68629)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opNone)
        Me.GroupBox1.Controls.Add(Me.opConst)
        Me.GroupBox1.Controls.Add(Me.txtZ)
        Me.GroupBox1.Controls.Add(Me.opField)
        Me.GroupBox1.Controls.Add(Me.opZ)
        Me.GroupBox1.Controls.Add(Me.cmbZ)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 214)
        Me.GroupBox1.Name = StringTable.Lookup(15213)
        Me.GroupBox1.Size = New System.Drawing.Size(292, 72)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringTable.Lookup(68646)
        '
        'opNone
        '
        Me.opNone.AutoSize = True
        Me.opNone.Checked = True
        Me.opNone.Location = New System.Drawing.Point(235, 19)
        Me.opNone.Name = StringTable.Lookup(68673)
        Me.opNone.Size = New System.Drawing.Size(51, 17)
        Me.opNone.TabIndex = 3
        Me.opNone.TabStop = True
        Me.opNone.Text = StringTable.Lookup(45055)
        Me.opNone.UseVisualStyleBackColor = True
        '
        'opConst
        '
        Me.opConst.AutoSize = True
        Me.opConst.Location = New System.Drawing.Point(155, 19)
        Me.opConst.Name = StringTable.Lookup(68686)
        Me.opConst.Size = New System.Drawing.Size(67, 17)
        Me.opConst.TabIndex = 2
        Me.opConst.TabStop = True
        Me.opConst.Text = StringTable.Lookup(68701)
        Me.opConst.UseVisualStyleBackColor = True
        '
        'txtZ
        '
        Me.txtZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtZ.Location = New System.Drawing.Point(6, 42)
        Me.txtZ.Name = StringTable.Lookup(68718)
        Me.txtZ.Size = New System.Drawing.Size(257, 20)
        Me.txtZ.TabIndex = 24
        Me.txtZ.Text = StringTable.Lookup(7799)
        Me.txtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtZ.Visible = False
        '
        'opField
        '
        Me.opField.AutoSize = True
        Me.opField.Location = New System.Drawing.Point(95, 19)
        Me.opField.Name = StringTable.Lookup(68727)
        Me.opField.Size = New System.Drawing.Size(47, 17)
        Me.opField.TabIndex = 1
        Me.opField.Text = StringTable.Lookup(51586)
        Me.opField.UseVisualStyleBackColor = True
        '
        'opZ
        '
        Me.opZ.AutoSize = True
        Me.opZ.Location = New System.Drawing.Point(6, 19)
        Me.opZ.Name = StringTable.Lookup(68742)
        Me.opZ.Size = New System.Drawing.Size(76, 17)
        Me.opZ.TabIndex = 0
        Me.opZ.TabStop = True
        Me.opZ.Text = StringTable.Lookup(68749)
        Me.opZ.UseVisualStyleBackColor = True
        '
        'cmbZ
        '
        Me.cmbZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZ.FormattingEnabled = True
        Me.cmbZ.Location = New System.Drawing.Point(6, 42)
        Me.cmbZ.Name = StringTable.Lookup(56917)
        Me.cmbZ.Size = New System.Drawing.Size(257, 21)
        Me.cmbZ.TabIndex = 19
        Me.cmbZ.Visible = False
        '
        'cmbTransp
        '
        Me.cmbTransp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransp.FormattingEnabled = True
        Me.cmbTransp.Location = New System.Drawing.Point(115, 185)
        Me.cmbTransp.Name = StringTable.Lookup(68770)
        Me.cmbTransp.Size = New System.Drawing.Size(51, 21)
        Me.cmbTransp.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 188)
        Me.Label6.Name = StringTable.Lookup(15938)
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = StringTable.Lookup(68789)
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(20, 111)
        Me.txtDescription.Name = StringTable.Lookup(68814)
        Me.txtDescription.Size = New System.Drawing.Size(256, 20)
        Me.txtDescription.TabIndex = 22
        Me.txtDescription.Text = StringTable.Lookup(68843)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 94)
        Me.Label5.Name = StringTable.Lookup(15326)
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = StringTable.Lookup(68894)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 137)
        Me.Label3.Name = StringTable.Lookup(17589)
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = StringTable.Lookup(68925)
        '
        'cmbLabelField
        '
        Me.cmbLabelField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLabelField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabelField.FormattingEnabled = True
        Me.cmbLabelField.Location = New System.Drawing.Point(20, 153)
        Me.cmbLabelField.Name = StringTable.Lookup(68948)
        Me.cmbLabelField.Size = New System.Drawing.Size(256, 21)
        Me.cmbLabelField.TabIndex = 17
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 67)
        Me.txtResult.Name = StringTable.Lookup(22467)
        Me.txtResult.Size = New System.Drawing.Size(256, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject(StringTable.Lookup(45089)), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(282, 64)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = StringTable.Lookup(45120)
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject(StringTable.Lookup(45139)), System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(282, 19)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = StringTable.Lookup(45178)
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 50)
        Me.Label2.Name = StringTable.Lookup(16912)
        Me.Label2.Size = New System.Drawing.Size(118, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = StringTable.Lookup(68975)
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 21)
        Me.cmbLay.Name = StringTable.Lookup(45230)
        Me.cmbLay.Size = New System.Drawing.Size(256, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 5)
        Me.Label1.Name = StringTable.Lookup(16810)
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = StringTable.Lookup(45243)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = StringTable.Lookup(21527)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 513)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = StringTable.Lookup(25833)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = StringTable.Lookup(26093)
        Me.helpBrowser.Size = New System.Drawing.Size(301, 507)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 573)
        Me.cmdFinish.Name = StringTable.Lookup(45266)
        Me.cmdFinish.Size = New System.Drawing.Size(188, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = StringTable.Lookup(935)
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(200, 572)
        Me.cmdClose.Name = StringTable.Lookup(17929)
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = StringTable.Lookup(14275)
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 548)
        Me.labMessage.Name = StringTable.Lookup(45285)
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = StringTable.Lookup(45306)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(126, 445)
        Me.Label9.Name = StringTable.Lookup(15769)
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = StringTable.Lookup(69020)
        '
        'ExportToGoogleWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(324, 597)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 300)
        Me.Name = StringTable.Lookup(69033)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = StringTable.Lookup(30426)
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.panLine.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents cmbZ As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbLabelField As System.Windows.Forms.ComboBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtZ As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbTransp As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opNone As System.Windows.Forms.RadioButton
    Friend WithEvents opConst As System.Windows.Forms.RadioButton
    Friend WithEvents opField As System.Windows.Forms.RadioButton
    Friend WithEvents opZ As System.Windows.Forms.RadioButton
    Friend WithEvents cmbZUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbZType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkExtrude As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLine As System.Windows.Forms.ComboBox
    Friend WithEvents labLine As System.Windows.Forms.Label
    Friend WithEvents cmbFill As System.Windows.Forms.ComboBox
    Friend WithEvents labFill As System.Windows.Forms.Label
    Friend WithEvents panLine As System.Windows.Forms.Panel
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents txtLineWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkLabels As System.Windows.Forms.CheckBox
    Friend WithEvents lstSymbols As System.Windows.Forms.ListView
    Friend WithEvents symbolImageList As System.Windows.Forms.ImageList
    Friend WithEvents cmdSymbol As System.Windows.Forms.Button
    Friend WithEvents txtPrec As System.Windows.Forms.TextBox
    Friend WithEvents lblPrec As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
