<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Points2PiesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Points2PiesWizard))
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
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AngleCombo = New System.Windows.Forms.ComboBox()
        Me.cmbDist = New System.Windows.Forms.ComboBox()
        Me.cmbDir = New System.Windows.Forms.ComboBox()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.cmdInputLayer = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LayerCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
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
        Me.tabWiz.Size = New System.Drawing.Size(314, 409)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.fraDirUnits)
        Me.TabPage1.Controls.Add(Me.labDirType)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.opType3)
        Me.TabPage1.Controls.Add(Me.opType2)
        Me.TabPage1.Controls.Add(Me.opType1)
        Me.TabPage1.Controls.Add(Me.opType0)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.AngleCombo)
        Me.TabPage1.Controls.Add(Me.cmbDist)
        Me.TabPage1.Controls.Add(Me.cmbDir)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.LayerCombo)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(306, 383)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Поля"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fraDirUnits
        '
        Me.fraDirUnits.Controls.Add(Me.opUnit4)
        Me.fraDirUnits.Controls.Add(Me.opUnit3)
        Me.fraDirUnits.Controls.Add(Me.opUnit2)
        Me.fraDirUnits.Controls.Add(Me.opUnit1)
        Me.fraDirUnits.Controls.Add(Me.opUnit0)
        Me.fraDirUnits.Location = New System.Drawing.Point(12, 326)
        Me.fraDirUnits.Name = "fraDirUnits"
        Me.fraDirUnits.Size = New System.Drawing.Size(282, 48)
        Me.fraDirUnits.TabIndex = 52
        Me.fraDirUnits.TabStop = False
        Me.fraDirUnits.Text = "Единицы измерения угла"
        '
        'opUnit4
        '
        Me.opUnit4.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit4.Location = New System.Drawing.Point(221, 19)
        Me.opUnit4.Name = "opUnit4"
        Me.opUnit4.Size = New System.Drawing.Size(46, 20)
        Me.opUnit4.TabIndex = 4
        Me.opUnit4.Text = "грады"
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
        Me.opUnit3.Text = "' , """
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
        Me.opUnit2.Text = "' "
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
        Me.opUnit1.Text = "т.м.д"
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
        Me.opUnit0.Text = "°"
        Me.opUnit0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit0.UseVisualStyleBackColor = True
        '
        'labDirType
        '
        Me.labDirType.AutoSize = True
        Me.labDirType.Location = New System.Drawing.Point(152, 221)
        Me.labDirType.Name = "labDirType"
        Me.labDirType.Size = New System.Drawing.Size(31, 13)
        Me.labDirType.TabIndex = 51
        Me.labDirType.Text = "Азим"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 221)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Тип угла низа"
        '
        'opType3
        '
        Me.opType3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.opType3.Location = New System.Drawing.Point(222, 241)
        Me.opType3.Name = "opType3"
        Me.opType3.Size = New System.Drawing.Size(70, 70)
        Me.opType3.TabIndex = 48
        Me.opType3.Tag = "ВС"
        Me.opType3.UseVisualStyleBackColor = True
        '
        'opType2
        '
        Me.opType2.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.opType2.Location = New System.Drawing.Point(152, 241)
        Me.opType2.Name = "opType2"
        Me.opType2.Size = New System.Drawing.Size(70, 70)
        Me.opType2.TabIndex = 47
        Me.opType2.Tag = "ЮА"
        Me.opType2.UseVisualStyleBackColor = True
        '
        'opType1
        '
        Me.opType1.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.opType1.Location = New System.Drawing.Point(82, 241)
        Me.opType1.Name = "opType1"
        Me.opType1.Size = New System.Drawing.Size(70, 70)
        Me.opType1.TabIndex = 46
        Me.opType1.Tag = "ВЮ"
        Me.opType1.UseVisualStyleBackColor = True
        '
        'opType0
        '
        Me.opType0.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType0.Checked = True
        Me.opType0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.opType0.Location = New System.Drawing.Point(12, 241)
        Me.opType0.Name = "opType0"
        Me.opType0.Size = New System.Drawing.Size(70, 70)
        Me.opType0.TabIndex = 45
        Me.opType0.TabStop = True
        Me.opType0.Tag = "Азим"
        Me.opType0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 186)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Поле облас земель"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 151)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Поле расстоян"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 115)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Поле азимута"
        '
        'AngleCombo
        '
        Me.AngleCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AngleCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AngleCombo.FormattingEnabled = True
        Me.AngleCombo.Location = New System.Drawing.Point(116, 183)
        Me.AngleCombo.Name = "AngleCombo"
        Me.AngleCombo.Size = New System.Drawing.Size(138, 21)
        Me.AngleCombo.TabIndex = 19
        '
        'cmbDist
        '
        Me.cmbDist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDist.FormattingEnabled = True
        Me.cmbDist.Location = New System.Drawing.Point(116, 148)
        Me.cmbDist.Name = "cmbDist"
        Me.cmbDist.Size = New System.Drawing.Size(138, 21)
        Me.cmbDist.TabIndex = 17
        '
        'cmbDir
        '
        Me.cmbDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDir.FormattingEnabled = True
        Me.cmbDir.Location = New System.Drawing.Point(116, 112)
        Me.cmbDir.Name = "cmbDir"
        Me.cmbDir.Size = New System.Drawing.Size(138, 21)
        Me.cmbDir.TabIndex = 17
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
        Me.Label2.Text = "Выходной сл"
        '
        'LayerCombo
        '
        Me.LayerCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayerCombo.FormattingEnabled = True
        Me.LayerCombo.Location = New System.Drawing.Point(20, 24)
        Me.LayerCombo.Name = "LayerCombo"
        Me.LayerCombo.Size = New System.Drawing.Size(234, 21)
        Me.LayerCombo.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ОДИН ПЕРЕХ"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(306, 383)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Справка"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.Size = New System.Drawing.Size(300, 377)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 443)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Начать"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(195, 442)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Закрыть"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 418)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "message"
        '
        'Points2PiesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 467)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 300)
        Me.Name = "Points2PiesWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Создание кругов"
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
    Friend WithEvents LayerCombo As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdFinish As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents helpBrowser As WebBrowser
    Friend WithEvents cmdResult As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents AngleCombo As ComboBox
    Friend WithEvents cmbDist As ComboBox
    Friend WithEvents labMessage As Label
    Friend WithEvents cmbDir As ComboBox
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
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
End Class
