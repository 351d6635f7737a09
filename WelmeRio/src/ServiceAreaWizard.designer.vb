<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServiceAreaWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServiceAreaWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbBarrierDirection = New System.Windows.Forms.ComboBox()
        Me.Direction = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSelectBarrier = New System.Windows.Forms.Button()
        Me.txtCutoff = New System.Windows.Forms.TextBox()
        Me.cmbBarrier = New System.Windows.Forms.ComboBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTolerance = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbCutoffField = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtInputNetwork = New System.Windows.Forms.TextBox()
        Me.cmdInputNetwork = New System.Windows.Forms.Button()
        Me.cmdInputLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.chkUnreachable = New System.Windows.Forms.CheckBox()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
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
        Me.tabWiz.Name = App.StringTable.Lookup(44971)
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(315, 486)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.chkUnreachable)
        Me.TabPage1.Controls.Add(Me.cmbBarrierDirection)
        Me.TabPage1.Controls.Add(Me.Direction)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.cmdSelectBarrier)
        Me.TabPage1.Controls.Add(Me.txtCutoff)
        Me.TabPage1.Controls.Add(Me.cmbBarrier)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtTolerance)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.cmbCutoffField)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = App.StringTable.Lookup(21497)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 460)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = App.StringTable.Lookup(44984)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cmbBarrierDirection
        '
        Me.cmbBarrierDirection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarrierDirection.FormattingEnabled = True
        Me.cmbBarrierDirection.Location = New System.Drawing.Point(130, 259)
        Me.cmbBarrierDirection.Name = App.StringTable.Lookup(80127)
        Me.cmbBarrierDirection.Size = New System.Drawing.Size(125, 21)
        Me.cmbBarrierDirection.TabIndex = 64
        '
        'Direction
        '
        Me.Direction.AutoSize = True
        Me.Direction.Location = New System.Drawing.Point(17, 262)
        Me.Direction.Name = App.StringTable.Lookup(80166)
        Me.Direction.Size = New System.Drawing.Size(107, 13)
        Me.Direction.TabIndex = 63
        Me.Direction.Text = App.StringTable.Lookup(80185)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 300)
        Me.Label4.Name = App.StringTable.Lookup(15376)
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = App.StringTable.Lookup(84379)
        '
        'cmdSelectBarrier
        '
        Me.cmdSelectBarrier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectBarrier.Image = CType(resources.GetObject(App.StringTable.Lookup(80261)), System.Drawing.Image)
        Me.cmdSelectBarrier.Location = New System.Drawing.Point(267, 221)
        Me.cmdSelectBarrier.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.Name = App.StringTable.Lookup(80306)
        Me.cmdSelectBarrier.Size = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.TabIndex = 62
        Me.cmdSelectBarrier.UseVisualStyleBackColor = True
        '
        'txtCutoff
        '
        Me.txtCutoff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCutoff.BackColor = System.Drawing.SystemColors.Window
        Me.txtCutoff.Location = New System.Drawing.Point(121, 297)
        Me.txtCutoff.Name = App.StringTable.Lookup(84404)
        Me.txtCutoff.Size = New System.Drawing.Size(134, 20)
        Me.txtCutoff.TabIndex = 55
        Me.txtCutoff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbBarrier
        '
        Me.cmbBarrier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarrier.FormattingEnabled = True
        Me.cmbBarrier.Location = New System.Drawing.Point(20, 221)
        Me.cmbBarrier.Name = App.StringTable.Lookup(80360)
        Me.cmbBarrier.Size = New System.Drawing.Size(235, 21)
        Me.cmbBarrier.TabIndex = 61
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 134)
        Me.txtResult.Name = App.StringTable.Lookup(22467)
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 54
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 205)
        Me.Label7.Name = App.StringTable.Lookup(15871)
        Me.Label7.Size = New System.Drawing.Size(103, 13)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = App.StringTable.Lookup(80412)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 174)
        Me.Label5.Name = App.StringTable.Lookup(15326)
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = App.StringTable.Lookup(80232)
        '
        'txtTolerance
        '
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(121, 171)
        Me.txtTolerance.Name = App.StringTable.Lookup(45064)
        Me.txtTolerance.Size = New System.Drawing.Size(134, 20)
        Me.txtTolerance.TabIndex = 52
        Me.txtTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.Image = App.ButtonImages.Save
        Me.cmdResult.Location = New System.Drawing.Point(267, 132)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = App.StringTable.Lookup(45120)
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 27
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 116)
        Me.Label3.Name = App.StringTable.Lookup(17589)
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = App.StringTable.Lookup(45205)
        '
        'cmbCutoffField
        '
        Me.cmbCutoffField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCutoffField.FormattingEnabled = True
        Me.cmbCutoffField.Location = New System.Drawing.Point(97, 333)
        Me.cmbCutoffField.Name = App.StringTable.Lookup(84423)
        Me.cmbCutoffField.Size = New System.Drawing.Size(158, 21)
        Me.cmbCutoffField.TabIndex = 24
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 336)
        Me.Label6.Name = App.StringTable.Lookup(15938)
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = App.StringTable.Lookup(84452)
        '
        'txtInputNetwork
        '
        Me.txtInputNetwork.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputNetwork.Enabled = False
        Me.txtInputNetwork.Location = New System.Drawing.Point(20, 34)
        Me.txtInputNetwork.Name = App.StringTable.Lookup(80381)
        Me.txtInputNetwork.Size = New System.Drawing.Size(235, 20)
        Me.txtInputNetwork.TabIndex = 16
        '
        'cmdInputNetwork
        '
        Me.cmdInputNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputNetwork.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdInputNetwork.Image = App.ButtonImages.open
        Me.cmdInputNetwork.Location = New System.Drawing.Point(267, 34)
        Me.cmdInputNetwork.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.Name = App.StringTable.Lookup(80498)
        Me.cmdInputNetwork.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.TabIndex = 14
        Me.cmdInputNetwork.UseVisualStyleBackColor = True
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = App.ButtonImages.open
        Me.cmdInputLayer.Location = New System.Drawing.Point(267, 82)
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
        Me.Label2.Location = New System.Drawing.Point(17, 17)
        Me.Label2.Name = App.StringTable.Lookup(16912)
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = App.StringTable.Lookup(80529)
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 82)
        Me.cmbLay.Name = App.StringTable.Lookup(45230)
        Me.cmbLay.Size = New System.Drawing.Size(235, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 66)
        Me.Label1.Name = App.StringTable.Lookup(16810)
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = App.StringTable.Lookup(84477)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = App.StringTable.Lookup(21527)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 460)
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
        Me.helpBrowser.Size = New System.Drawing.Size(301, 454)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 520)
        Me.cmdFinish.Name = App.StringTable.Lookup(45266)
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = App.StringTable.Lookup(935)
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 519)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 495)
        Me.labMessage.Name = App.StringTable.Lookup(45285)
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = App.StringTable.Lookup(45306)
        '
        'chkUnreachable
        '
        Me.chkUnreachable.AutoSize = True
        Me.chkUnreachable.Location = New System.Drawing.Point(20, 373)
        Me.chkUnreachable.Name = App.StringTable.Lookup(84736)
        Me.chkUnreachable.Size = New System.Drawing.Size(192, 17)
        Me.chkUnreachable.TabIndex = 65
        Me.chkUnreachable.Text = App.StringTable.Lookup(84765)
        Me.chkUnreachable.UseVisualStyleBackColor = True
        '
        'ServiceAreaWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 544)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = App.StringTable.Lookup(84832)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = App.StringTable.Lookup(84867)
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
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
    Friend WithEvents cmdInputNetwork As System.Windows.Forms.Button
    Friend WithEvents txtInputNetwork As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmbCutoffField As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCutoff As System.Windows.Forms.TextBox
    Friend WithEvents cmbBarrierDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Direction As System.Windows.Forms.Label
    Friend WithEvents cmdSelectBarrier As System.Windows.Forms.Button
    Friend WithEvents cmbBarrier As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkUnreachable As System.Windows.Forms.CheckBox
End Class
