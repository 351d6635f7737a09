<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CogoInverseWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CogoInverseWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.fraDirUnits = New System.Windows.Forms.GroupBox()
        Me.opUnit4 = New System.Windows.Forms.RadioButton()
        Me.opUnit3 = New System.Windows.Forms.RadioButton()
        Me.opUnit2 = New System.Windows.Forms.RadioButton()
        Me.opUnit1 = New System.Windows.Forms.RadioButton()
        Me.opUnit0 = New System.Windows.Forms.RadioButton()
        Me.labDirType = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.opType3 = New System.Windows.Forms.RadioButton()
        Me.opType2 = New System.Windows.Forms.RadioButton()
        Me.opType1 = New System.Windows.Forms.RadioButton()
        Me.opType0 = New System.Windows.Forms.RadioButton()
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
        Me.cmbAng = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLin = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkZM = New System.Windows.Forms.CheckBox()
        Me.chkXY = New System.Windows.Forms.CheckBox()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fraDirUnits.SuspendLayout()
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
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(314, 418)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.chkZM)
        Me.TabPage1.Controls.Add(Me.chkXY)
        Me.TabPage1.Controls.Add(Me.cmbAng)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.cmbLin)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.fraDirUnits)
        Me.TabPage1.Controls.Add(Me.labDirType)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.opType3)
        Me.TabPage1.Controls.Add(Me.opType2)
        Me.TabPage1.Controls.Add(Me.opType1)
        Me.TabPage1.Controls.Add(Me.opType0)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(306, 392)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Options"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fraDirUnits
        '
        Me.fraDirUnits.Controls.Add(Me.opUnit4)
        Me.fraDirUnits.Controls.Add(Me.opUnit3)
        Me.fraDirUnits.Controls.Add(Me.opUnit2)
        Me.fraDirUnits.Controls.Add(Me.opUnit1)
        Me.fraDirUnits.Controls.Add(Me.opUnit0)
        Me.fraDirUnits.Location = New System.Drawing.Point(14, 265)
        Me.fraDirUnits.Name = "fraDirUnits"
        Me.fraDirUnits.Size = New System.Drawing.Size(282, 48)
        Me.fraDirUnits.TabIndex = 52
        Me.fraDirUnits.TabStop = False
        Me.fraDirUnits.Text = "Azimuth Units"
        '
        'opUnit4
        '
        Me.opUnit4.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit4.Location = New System.Drawing.Point(221, 19)
        Me.opUnit4.Name = "opUnit4"
        Me.opUnit4.Size = New System.Drawing.Size(46, 20)
        Me.opUnit4.TabIndex = 4
        Me.opUnit4.Text = "Mils"
        Me.opUnit4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit4.UseVisualStyleBackColor = True
        '
        'opUnit3
        '
        Me.opUnit3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit3.Location = New System.Drawing.Point(167, 19)
        Me.opUnit3.Name = "opUnit3"
        Me.opUnit3.Size = New System.Drawing.Size(46, 20)
        Me.opUnit3.TabIndex = 3
        Me.opUnit3.Text = "Grad"
        Me.opUnit3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit3.UseVisualStyleBackColor = True
        '
        'opUnit2
        '
        Me.opUnit2.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit2.Location = New System.Drawing.Point(113, 19)
        Me.opUnit2.Name = "opUnit2"
        Me.opUnit2.Size = New System.Drawing.Size(46, 20)
        Me.opUnit2.TabIndex = 2
        Me.opUnit2.Text = "Degree"
        Me.opUnit2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit2.UseVisualStyleBackColor = True
        '
        'opUnit1
        '
        Me.opUnit1.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit1.Location = New System.Drawing.Point(59, 19)
        Me.opUnit1.Name = "opUnit1"
        Me.opUnit1.Size = New System.Drawing.Size(46, 20)
        Me.opUnit1.TabIndex = 1
        Me.opUnit1.Text = "Quadrant"
        Me.opUnit1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit1.UseVisualStyleBackColor = True
        '
        'opUnit0
        '
        Me.opUnit0.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit0.Checked = True
        Me.opUnit0.Location = New System.Drawing.Point(5, 19)
        Me.opUnit0.Name = "opUnit0"
        Me.opUnit0.Size = New System.Drawing.Size(46, 20)
        Me.opUnit0.TabIndex = 0
        Me.opUnit0.TabStop = True
        Me.opUnit0.Text = "Normal"
        Me.opUnit0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit0.UseVisualStyleBackColor = True
        '
        'labDirType
        '
        Me.labDirType.AutoSize = True
        Me.labDirType.Location = New System.Drawing.Point(154, 160)
        Me.labDirType.Name = "labDirType"
        Me.labDirType.Size = New System.Drawing.Size(31, 13)
        Me.labDirType.TabIndex = 51
        Me.labDirType.Text = "North"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Direction Type"
        '
        'opType3
        '
        Me.opType3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.opType3.Location = New System.Drawing.Point(224, 180)
        Me.opType3.Name = "opType3"
        Me.opType3.Size = New System.Drawing.Size(70, 70)
        Me.opType3.TabIndex = 48
        Me.opType3.Tag = "East"
        Me.opType3.UseVisualStyleBackColor = True
        '
        'opType2
        '
        Me.opType2.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.opType2.Location = New System.Drawing.Point(154, 180)
        Me.opType2.Name = "opType2"
        Me.opType2.Size = New System.Drawing.Size(70, 70)
        Me.opType2.TabIndex = 47
        Me.opType2.Tag = "South"
        Me.opType2.UseVisualStyleBackColor = True
        '
        'opType1
        '
        Me.opType1.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.opType1.Location = New System.Drawing.Point(84, 180)
        Me.opType1.Name = "opType1"
        Me.opType1.Size = New System.Drawing.Size(70, 70)
        Me.opType1.TabIndex = 46
        Me.opType1.Tag = "West"
        Me.opType1.UseVisualStyleBackColor = True
        '
        'opType0
        '
        Me.opType0.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType0.Checked = True
        Me.opType0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.opType0.Location = New System.Drawing.Point(14, 180)
        Me.opType0.Name = "opType0"
        Me.opType0.Size = New System.Drawing.Size(70, 70)
        Me.opType0.TabIndex = 45
        Me.opType0.TabStop = True
        Me.opType0.Tag = "North"
        Me.opType0.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 77)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(234, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(271, 74)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(271, 24)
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
        Me.Label2.Location = New System.Drawing.Point(17, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Result Layer"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 24)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(234, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 8)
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
        Me.TabPage2.Size = New System.Drawing.Size(306, 346)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Help"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(300, 340)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 452)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Finish"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(195, 451)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 427)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'cmbAng
        '
        Me.cmbAng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAng.FormattingEnabled = True
        Me.cmbAng.Location = New System.Drawing.Point(137, 362)
        Me.cmbAng.Name = "cmbAng"
        Me.cmbAng.Size = New System.Drawing.Size(40, 21)
        Me.cmbAng.TabIndex = 56
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 365)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 13)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "Azimuth Decimal"
        '
        'cmbLin
        '
        Me.cmbLin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLin.FormattingEnabled = True
        Me.cmbLin.Location = New System.Drawing.Point(137, 324)
        Me.cmbLin.Name = "cmbLin"
        Me.cmbLin.Size = New System.Drawing.Size(40, 21)
        Me.cmbLin.TabIndex = 54
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 327)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 53
        Me.Label4.Text = "Distance Decimal"
        '
        'chkZM
        '
        Me.chkZM.AutoSize = True
        Me.chkZM.Location = New System.Drawing.Point(19, 136)
        Me.chkZM.Name = "chkZM"
        Me.chkZM.Size = New System.Drawing.Size(157, 17)
        Me.chkZM.TabIndex = 58
        Me.chkZM.Text = "Add Z && M to XY Layer"
        Me.chkZM.UseVisualStyleBackColor = True
        '
        'chkXY
        '
        Me.chkXY.AutoSize = True
        Me.chkXY.Location = New System.Drawing.Point(19, 113)
        Me.chkXY.Name = "chkXY"
        Me.chkXY.Size = New System.Drawing.Size(156, 17)
        Me.chkXY.TabIndex = 57
        Me.chkXY.Text = "Add Inverse to XY Layers"
        Me.chkXY.UseVisualStyleBackColor = True
        '
        'CogoInverseWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 476)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 300)
        Me.Name = "CogoInverseWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Cogo Inverse Wizard"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.fraDirUnits.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tabWiz As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents cmdInputLayer As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbLay As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdFinish As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents helpBrowser As WebBrowser
    Friend WithEvents cmdResult As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents labMessage As Label
    Friend WithEvents fraDirUnits As GroupBox
    Friend WithEvents opUnit4 As RadioButton
    Friend WithEvents opUnit3 As RadioButton
    Friend WithEvents opUnit2 As RadioButton
    Friend WithEvents opUnit1 As RadioButton
    Friend WithEvents opUnit0 As RadioButton
    Friend WithEvents labDirType As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents opType3 As RadioButton
    Friend WithEvents opType2 As RadioButton
    Friend WithEvents opType1 As RadioButton
    Friend WithEvents opType0 As RadioButton
    Friend WithEvents cmbAng As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbLin As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents chkZM As CheckBox
    Friend WithEvents chkXY As CheckBox
End Class
