<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VectorGridWizard
    Inherits System.Windows.Forms.Form

    'Form Overrides dispose method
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VectorGridWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtSizeX = New System.Windows.Forms.TextBox()
        Me.grType = New System.Windows.Forms.GroupBox()
        Me.txtMaxY = New System.Windows.Forms.TextBox()
        Me.txtMaxX = New System.Windows.Forms.TextBox()
        Me.txtMinY = New System.Windows.Forms.TextBox()
        Me.txtMinX = New System.Windows.Forms.TextBox()
        Me.labMaxY = New System.Windows.Forms.Label()
        Me.labMaxX = New System.Windows.Forms.Label()
        Me.labMinY = New System.Windows.Forms.Label()
        Me.labMinX = New System.Windows.Forms.Label()
        Me.opOrigin = New System.Windows.Forms.RadioButton()
        Me.opExtents = New System.Windows.Forms.RadioButton()
        Me.chkRefLayer = New System.Windows.Forms.CheckBox()
        Me.grRefLayer = New System.Windows.Forms.GroupBox()
        Me.cmdInputLayer = New System.Windows.Forms.Button()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.lblUnits1 = New System.Windows.Forms.Label()
        Me.labSizeY = New System.Windows.Forms.Label()
        Me.labSizeX = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSizeY = New System.Windows.Forms.TextBox()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbGridType = New System.Windows.Forms.ComboBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grType.SuspendLayout()
        Me.grRefLayer.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(314, 448)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.txtSizeX)
        Me.TabPage1.Controls.Add(Me.grType)
        Me.TabPage1.Controls.Add(Me.chkRefLayer)
        Me.TabPage1.Controls.Add(Me.grRefLayer)
        Me.TabPage1.Controls.Add(Me.lblUnits1)
        Me.TabPage1.Controls.Add(Me.labSizeY)
        Me.TabPage1.Controls.Add(Me.labSizeX)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtSizeY)
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmbGridType)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(306, 422)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Main"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtSizeX
        '
        Me.txtSizeX.Location = New System.Drawing.Point(116, 95)
        Me.txtSizeX.Name = "txtSizeX"
        Me.txtSizeX.Size = New System.Drawing.Size(77, 20)
        Me.txtSizeX.TabIndex = 45
        Me.txtSizeX.Text = "1000"
        Me.txtSizeX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grType
        '
        Me.grType.Controls.Add(Me.txtMaxY)
        Me.grType.Controls.Add(Me.txtMaxX)
        Me.grType.Controls.Add(Me.txtMinY)
        Me.grType.Controls.Add(Me.txtMinX)
        Me.grType.Controls.Add(Me.labMaxY)
        Me.grType.Controls.Add(Me.labMaxX)
        Me.grType.Controls.Add(Me.labMinY)
        Me.grType.Controls.Add(Me.labMinX)
        Me.grType.Controls.Add(Me.opOrigin)
        Me.grType.Controls.Add(Me.opExtents)
        Me.grType.Location = New System.Drawing.Point(9, 235)
        Me.grType.Name = "grType"
        Me.grType.Size = New System.Drawing.Size(291, 179)
        Me.grType.TabIndex = 44
        Me.grType.TabStop = False
        Me.grType.Text = "Dimension"
        '
        'txtMaxY
        '
        Me.txtMaxY.Location = New System.Drawing.Point(132, 143)
        Me.txtMaxY.Name = "txtMaxY"
        Me.txtMaxY.Size = New System.Drawing.Size(153, 20)
        Me.txtMaxY.TabIndex = 48
        Me.txtMaxY.Text = "1000"
        Me.txtMaxY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMaxX
        '
        Me.txtMaxX.Location = New System.Drawing.Point(132, 112)
        Me.txtMaxX.Name = "txtMaxX"
        Me.txtMaxX.Size = New System.Drawing.Size(153, 20)
        Me.txtMaxX.TabIndex = 47
        Me.txtMaxX.Text = "1000"
        Me.txtMaxX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinY
        '
        Me.txtMinY.Location = New System.Drawing.Point(132, 81)
        Me.txtMinY.Name = "txtMinY"
        Me.txtMinY.Size = New System.Drawing.Size(153, 20)
        Me.txtMinY.TabIndex = 46
        Me.txtMinY.Text = "1000"
        Me.txtMinY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinX
        '
        Me.txtMinX.Location = New System.Drawing.Point(132, 50)
        Me.txtMinX.Name = "txtMinX"
        Me.txtMinX.Size = New System.Drawing.Size(153, 20)
        Me.txtMinX.TabIndex = 45
        Me.txtMinX.Text = "1000"
        Me.txtMinX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labMaxY
        '
        Me.labMaxY.AutoSize = True
        Me.labMaxY.Location = New System.Drawing.Point(14, 146)
        Me.labMaxY.Name = "labMaxY"
        Me.labMaxY.Size = New System.Drawing.Size(37, 13)
        Me.labMaxY.TabIndex = 44
        Me.labMaxY.Text = "Max Y"
        '
        'labMaxX
        '
        Me.labMaxX.AutoSize = True
        Me.labMaxX.Location = New System.Drawing.Point(14, 115)
        Me.labMaxX.Name = "labMaxX"
        Me.labMaxX.Size = New System.Drawing.Size(37, 13)
        Me.labMaxX.TabIndex = 43
        Me.labMaxX.Text = "Max X"
        '
        'labMinY
        '
        Me.labMinY.AutoSize = True
        Me.labMinY.Location = New System.Drawing.Point(14, 84)
        Me.labMinY.Name = "labMinY"
        Me.labMinY.Size = New System.Drawing.Size(34, 13)
        Me.labMinY.TabIndex = 42
        Me.labMinY.Text = "Min Y"
        '
        'labMinX
        '
        Me.labMinX.AutoSize = True
        Me.labMinX.Location = New System.Drawing.Point(14, 53)
        Me.labMinX.Name = "labMinX"
        Me.labMinX.Size = New System.Drawing.Size(34, 13)
        Me.labMinX.TabIndex = 41
        Me.labMinX.Text = "Min X"
        '
        'opOrigin
        '
        Me.opOrigin.AutoSize = True
        Me.opOrigin.Location = New System.Drawing.Point(157, 19)
        Me.opOrigin.Name = "opOrigin"
        Me.opOrigin.Size = New System.Drawing.Size(52, 17)
        Me.opOrigin.TabIndex = 1
        Me.opOrigin.Text = "Origin"
        Me.opOrigin.UseVisualStyleBackColor = True
        '
        'opExtents
        '
        Me.opExtents.AutoSize = True
        Me.opExtents.Checked = True
        Me.opExtents.Location = New System.Drawing.Point(11, 19)
        Me.opExtents.Name = "opExtents"
        Me.opExtents.Size = New System.Drawing.Size(60, 17)
        Me.opExtents.TabIndex = 0
        Me.opExtents.TabStop = True
        Me.opExtents.Text = "Extents"
        Me.opExtents.UseVisualStyleBackColor = True
        '
        'chkRefLayer
        '
        Me.chkRefLayer.AutoSize = True
        Me.chkRefLayer.Checked = True
        Me.chkRefLayer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRefLayer.Location = New System.Drawing.Point(20, 156)
        Me.chkRefLayer.Name = "chkRefLayer"
        Me.chkRefLayer.Size = New System.Drawing.Size(118, 17)
        Me.chkRefLayer.TabIndex = 43
        Me.chkRefLayer.Text = "Use Reference Layer"
        Me.chkRefLayer.UseVisualStyleBackColor = True
        '
        'grRefLayer
        '
        Me.grRefLayer.Controls.Add(Me.cmdInputLayer)
        Me.grRefLayer.Controls.Add(Me.cmbLay)
        Me.grRefLayer.Location = New System.Drawing.Point(9, 179)
        Me.grRefLayer.Name = "grRefLayer"
        Me.grRefLayer.Size = New System.Drawing.Size(291, 47)
        Me.grRefLayer.TabIndex = 42
        Me.grRefLayer.TabStop = False
        Me.grRefLayer.Text = "Layer"
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"), System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(262, 19)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = "cmdInputLayer"
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = True
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(11, 19)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(234, 21)
        Me.cmbLay.TabIndex = 1
        '
        'lblUnits1
        '
        Me.lblUnits1.AutoSize = True
        Me.lblUnits1.Location = New System.Drawing.Point(221, 124)
        Me.lblUnits1.Name = "lblUnits1"
        Me.lblUnits1.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits1.TabIndex = 41
        Me.lblUnits1.Text = "Units"
        '
        'labSizeY
        '
        Me.labSizeY.AutoSize = True
        Me.labSizeY.Location = New System.Drawing.Point(17, 124)
        Me.labSizeY.Name = "labSizeY"
        Me.labSizeY.Size = New System.Drawing.Size(57, 13)
        Me.labSizeY.TabIndex = 40
        Me.labSizeY.Text = "Size Y, unit"
        '
        'labSizeX
        '
        Me.labSizeX.AutoSize = True
        Me.labSizeX.Location = New System.Drawing.Point(17, 98)
        Me.labSizeX.Name = "labSizeX"
        Me.labSizeX.Size = New System.Drawing.Size(57, 13)
        Me.labSizeX.TabIndex = 39
        Me.labSizeX.Text = "Size X, unit"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Grid type"
        '
        'txtSizeY
        '
        Me.txtSizeY.Location = New System.Drawing.Point(116, 121)
        Me.txtSizeY.Name = "txtSizeY"
        Me.txtSizeY.Size = New System.Drawing.Size(77, 20)
        Me.txtSizeY.TabIndex = 28
        Me.txtSizeY.Text = "1000"
        Me.txtSizeY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(221, 98)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 37
        Me.lblUnits.Text = "Units"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 24)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(234, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmbGridType
        '
        Me.cmbGridType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbGridType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGridType.FormattingEnabled = True
        Me.cmbGridType.Location = New System.Drawing.Point(116, 59)
        Me.cmbGridType.Name = "cmbGridType"
        Me.cmbGridType.Size = New System.Drawing.Size(138, 21)
        Me.cmbGridType.TabIndex = 25
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(271, 21)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output layer"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(306, 422)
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
        Me.helpBrowser.Size = New System.Drawing.Size(300, 416)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 482)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Execute"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(195, 481)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 457)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'VectorGridWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 506)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 300)
        Me.Name = "VectorGridWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Grid Wizard"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.grType.ResumeLayout(False)
        Me.grType.PerformLayout()
        Me.grRefLayer.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdInputLayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLay As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents txtSizeY As System.Windows.Forms.TextBox
    Friend WithEvents cmbGridType As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents grType As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxY As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxX As System.Windows.Forms.TextBox
    Friend WithEvents txtMinY As System.Windows.Forms.TextBox
    Friend WithEvents txtMinX As System.Windows.Forms.TextBox
    Friend WithEvents labMaxY As System.Windows.Forms.Label
    Friend WithEvents labMaxX As System.Windows.Forms.Label
    Friend WithEvents labMinY As System.Windows.Forms.Label
    Friend WithEvents labMinX As System.Windows.Forms.Label
    Friend WithEvents opOrigin As System.Windows.Forms.RadioButton
    Friend WithEvents opExtents As System.Windows.Forms.RadioButton
    Friend WithEvents chkRefLayer As System.Windows.Forms.CheckBox
    Friend WithEvents grRefLayer As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnits1 As System.Windows.Forms.Label
    Friend WithEvents labSizeY As System.Windows.Forms.Label
    Friend WithEvents labSizeX As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSizeX As System.Windows.Forms.TextBox
End Class
