<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SmoothPolygonsWizard
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SmoothPolygonsWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbPar2 = New System.Windows.Forms.ComboBox()
        Me.cmbPar1 = New System.Windows.Forms.ComboBox()
        Me.labPar2 = New System.Windows.Forms.Label()
        Me.labPar1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opT = New System.Windows.Forms.RadioButton()
        Me.opB = New System.Windows.Forms.RadioButton()
        Me.opBezier = New System.Windows.Forms.RadioButton()
        Me.lblUnits1 = New System.Windows.Forms.Label()
        Me.chkGeneralize = New System.Windows.Forms.CheckBox()
        Me.chkDensify = New System.Windows.Forms.CheckBox()
        Me.txtGeneralize = New System.Windows.Forms.TextBox()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.txtDensify = New System.Windows.Forms.TextBox()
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
        Me.tabWiz.Size = New System.Drawing.Size(315, 407)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lblUnits1)
        Me.TabPage1.Controls.Add(Me.chkGeneralize)
        Me.TabPage1.Controls.Add(Me.chkDensify)
        Me.TabPage1.Controls.Add(Me.txtGeneralize)
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.txtDensify)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 381)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Main parameters"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbPar2)
        Me.GroupBox2.Controls.Add(Me.cmbPar1)
        Me.GroupBox2.Controls.Add(Me.labPar2)
        Me.GroupBox2.Controls.Add(Me.labPar1)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 194)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(270, 56)
        Me.GroupBox2.TabIndex = 46
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parameters"
        '
        'cmbPar2
        '
        Me.cmbPar2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPar2.FormattingEnabled = True
        Me.cmbPar2.Location = New System.Drawing.Point(212, 24)
        Me.cmbPar2.Name = "cmbPar2"
        Me.cmbPar2.Size = New System.Drawing.Size(51, 21)
        Me.cmbPar2.TabIndex = 3
        '
        'cmbPar1
        '
        Me.cmbPar1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPar1.FormattingEnabled = True
        Me.cmbPar1.Location = New System.Drawing.Point(77, 24)
        Me.cmbPar1.Name = "cmbPar1"
        Me.cmbPar1.Size = New System.Drawing.Size(51, 21)
        Me.cmbPar1.TabIndex = 2
        '
        'labPar2
        '
        Me.labPar2.AutoSize = True
        Me.labPar2.Location = New System.Drawing.Point(161, 27)
        Me.labPar2.Name = "labPar2"
        Me.labPar2.Size = New System.Drawing.Size(51, 13)
        Me.labPar2.TabIndex = 1
        Me.labPar2.Text = "Degree U"
        '
        'labPar1
        '
        Me.labPar1.AutoSize = True
        Me.labPar1.Location = New System.Drawing.Point(6, 27)
        Me.labPar1.Name = "labPar1"
        Me.labPar1.Size = New System.Drawing.Size(68, 13)
        Me.labPar1.TabIndex = 0
        Me.labPar1.Text = "Degree U/V"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opT)
        Me.GroupBox1.Controls.Add(Me.opB)
        Me.GroupBox1.Controls.Add(Me.opBezier)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 140)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 48)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type of the Spline"
        '
        'opT
        '
        Me.opT.AutoSize = True
        Me.opT.Location = New System.Drawing.Point(199, 19)
        Me.opT.Name = "opT"
        Me.opT.Size = New System.Drawing.Size(64, 17)
        Me.opT.TabIndex = 2
        Me.opT.Text = "T Spline"
        Me.opT.UseVisualStyleBackColor = True
        '
        'opB
        '
        Me.opB.AutoSize = True
        Me.opB.Checked = True
        Me.opB.Location = New System.Drawing.Point(106, 19)
        Me.opB.Name = "opB"
        Me.opB.Size = New System.Drawing.Size(64, 17)
        Me.opB.TabIndex = 1
        Me.opB.TabStop = True
        Me.opB.Text = "B Spline"
        Me.opB.UseVisualStyleBackColor = True
        '
        'opBezier
        '
        Me.opBezier.AutoSize = True
        Me.opBezier.Location = New System.Drawing.Point(6, 19)
        Me.opBezier.Name = "opBezier"
        Me.opBezier.Size = New System.Drawing.Size(84, 17)
        Me.opBezier.TabIndex = 0
        Me.opBezier.Text = "Bezier curve"
        Me.opBezier.UseVisualStyleBackColor = True
        '
        'lblUnits1
        '
        Me.lblUnits1.AutoSize = True
        Me.lblUnits1.Location = New System.Drawing.Point(196, 353)
        Me.lblUnits1.Name = "lblUnits1"
        Me.lblUnits1.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits1.TabIndex = 44
        Me.lblUnits1.Text = "units"
        Me.lblUnits1.Visible = False
        '
        'chkGeneralize
        '
        Me.chkGeneralize.AutoSize = True
        Me.chkGeneralize.Location = New System.Drawing.Point(20, 327)
        Me.chkGeneralize.Name = "chkGeneralize"
        Me.chkGeneralize.Size = New System.Drawing.Size(154, 17)
        Me.chkGeneralize.TabIndex = 43
        Me.chkGeneralize.Text = "Generalize polygons, units"
        Me.chkGeneralize.UseVisualStyleBackColor = True
        '
        'chkDensify
        '
        Me.chkDensify.AutoSize = True
        Me.chkDensify.Location = New System.Drawing.Point(20, 269)
        Me.chkDensify.Name = "chkDensify"
        Me.chkDensify.Size = New System.Drawing.Size(148, 17)
        Me.chkDensify.TabIndex = 42
        Me.chkDensify.Text = "Densify polygons, units"
        Me.chkDensify.UseVisualStyleBackColor = True
        '
        'txtGeneralize
        '
        Me.txtGeneralize.Location = New System.Drawing.Point(20, 350)
        Me.txtGeneralize.Name = "txtGeneralize"
        Me.txtGeneralize.Size = New System.Drawing.Size(155, 20)
        Me.txtGeneralize.TabIndex = 41
        Me.txtGeneralize.Visible = False
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(196, 295)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 40
        Me.lblUnits.Text = "units"
        Me.lblUnits.Visible = False
        '
        'txtDensify
        '
        Me.txtDensify.BackColor = System.Drawing.SystemColors.Window
        Me.txtDensify.Location = New System.Drawing.Point(20, 292)
        Me.txtDensify.Name = "txtDensify"
        Me.txtDensify.Size = New System.Drawing.Size(155, 20)
        Me.txtDensify.TabIndex = 39
        Me.txtDensify.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDensify.Visible = False
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 98)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(267, 95)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(267, 45)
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
        Me.Label2.Location = New System.Drawing.Point(17, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output layer"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(235, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input layer"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 381)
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
        Me.helpBrowser.Size = New System.Drawing.Size(301, 375)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 441)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "&Finish"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 440)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Cancel"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 416)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "message"
        '
        'SmoothPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 465)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "SmoothPolygonsWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Smooth Polygons"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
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
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtDensify As System.Windows.Forms.TextBox
    Friend WithEvents chkGeneralize As System.Windows.Forms.CheckBox
    Friend WithEvents chkDensify As System.Windows.Forms.CheckBox
    Friend WithEvents txtGeneralize As System.Windows.Forms.TextBox
    Friend WithEvents lblUnits1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbPar2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPar1 As System.Windows.Forms.ComboBox
    Friend WithEvents labPar2 As System.Windows.Forms.Label
    Friend WithEvents labPar1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opT As System.Windows.Forms.RadioButton
    Friend WithEvents opB As System.Windows.Forms.RadioButton
    Friend WithEvents opBezier As System.Windows.Forms.RadioButton
End Class
