<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateRoutesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateRoutesWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.labMax = New System.Windows.Forms.Label
        Me.chkSelected = New System.Windows.Forms.CheckBox
        Me.grDir = New System.Windows.Forms.GroupBox
        Me.opStart3 = New System.Windows.Forms.RadioButton
        Me.opStart2 = New System.Windows.Forms.RadioButton
        Me.opStart1 = New System.Windows.Forms.RadioButton
        Me.opStart0 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.op2 = New System.Windows.Forms.RadioButton
        Me.op1 = New System.Windows.Forms.RadioButton
        Me.op0 = New System.Windows.Forms.RadioButton
        Me.cmbIdField = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.labMTo = New System.Windows.Forms.Label
        Me.labMFrom = New System.Windows.Forms.Label
        Me.labM = New System.Windows.Forms.Label
        Me.cmbMTo = New System.Windows.Forms.ComboBox
        Me.cmbMFrom = New System.Windows.Forms.ComboBox
        Me.cmbM = New System.Windows.Forms.ComboBox
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResult = New System.Windows.Forms.Button
        Me.cmdInputLayer = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.helpBrowser = New System.Windows.Forms.WebBrowser
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.labMessage = New System.Windows.Forms.Label
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.grDir.SuspendLayout()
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
        Me.tabWiz.Size = New System.Drawing.Size(314, 493)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.txtMax)
        Me.TabPage1.Controls.Add(Me.labMax)
        Me.TabPage1.Controls.Add(Me.chkSelected)
        Me.TabPage1.Controls.Add(Me.grDir)
        Me.TabPage1.Controls.Add(Me.op2)
        Me.TabPage1.Controls.Add(Me.op1)
        Me.TabPage1.Controls.Add(Me.op0)
        Me.TabPage1.Controls.Add(Me.cmbIdField)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.labMTo)
        Me.TabPage1.Controls.Add(Me.labMFrom)
        Me.TabPage1.Controls.Add(Me.labM)
        Me.TabPage1.Controls.Add(Me.cmbMTo)
        Me.TabPage1.Controls.Add(Me.cmbMFrom)
        Me.TabPage1.Controls.Add(Me.cmbM)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(306, 467)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Wizard"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtMax
        '
        Me.txtMax.BackColor = System.Drawing.SystemColors.Window
        Me.txtMax.Location = New System.Drawing.Point(189, 432)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(65, 20)
        Me.txtMax.TabIndex = 51
        Me.txtMax.Text = "1000"
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labMax
        '
        Me.labMax.AutoSize = True
        Me.labMax.Location = New System.Drawing.Point(19, 435)
        Me.labMax.Name = "labMax"
        Me.labMax.Size = New System.Drawing.Size(120, 13)
        Me.labMax.TabIndex = 50
        Me.labMax.Text = "Maximares holuttsok"
        '
        'chkSelected
        '
        Me.chkSelected.Location = New System.Drawing.Point(20, 395)
        Me.chkSelected.Name = "chkSelected"
        Me.chkSelected.Size = New System.Drawing.Size(264, 34)
        Me.chkSelected.TabIndex = 49
        Me.chkSelected.Text = "Csak a kijellt szakaszokra"
        Me.chkSelected.UseVisualStyleBackColor = True
        '
        'grDir
        '
        Me.grDir.Controls.Add(Me.opStart3)
        Me.grDir.Controls.Add(Me.opStart2)
        Me.grDir.Controls.Add(Me.opStart1)
        Me.grDir.Controls.Add(Me.opStart0)
        Me.grDir.Controls.Add(Me.Label5)
        Me.grDir.Location = New System.Drawing.Point(13, 293)
        Me.grDir.Name = "grDir"
        Me.grDir.Size = New System.Drawing.Size(281, 96)
        Me.grDir.TabIndex = 48
        Me.grDir.TabStop = False
        Me.grDir.Text = "Startpont"
        '
        'opStart3
        '
        Me.opStart3.AutoSize = True
        Me.opStart3.Location = New System.Drawing.Point(144, 73)
        Me.opStart3.Name = "opStart3"
        Me.opStart3.Size = New System.Drawing.Size(82, 17)
        Me.opStart3.TabIndex = 31
        Me.opStart3.TabStop = True
        Me.opStart3.Text = "a legjobbrl"
        Me.opStart3.UseVisualStyleBackColor = True
        '
        'opStart2
        '
        Me.opStart2.AutoSize = True
        Me.opStart2.Location = New System.Drawing.Point(9, 73)
        Me.opStart2.Name = "opStart2"
        Me.opStart2.Size = New System.Drawing.Size(75, 17)
        Me.opStart2.TabIndex = 30
        Me.opStart2.TabStop = True
        Me.opStart2.Text = "hosszrl"
        Me.opStart2.UseVisualStyleBackColor = True
        '
        'opStart1
        '
        Me.opStart1.AutoSize = True
        Me.opStart1.Location = New System.Drawing.Point(144, 50)
        Me.opStart1.Name = "opStart1"
        Me.opStart1.Size = New System.Drawing.Size(82, 17)
        Me.opStart1.TabIndex = 29
        Me.opStart1.TabStop = True
        Me.opStart1.Text = "a legjobbrl"
        Me.opStart1.UseVisualStyleBackColor = True
        '
        'opStart0
        '
        Me.opStart0.AutoSize = True
        Me.opStart0.Checked = True
        Me.opStart0.Location = New System.Drawing.Point(9, 50)
        Me.opStart0.Name = "opStart0"
        Me.opStart0.Size = New System.Drawing.Size(75, 17)
        Me.opStart0.TabIndex = 28
        Me.opStart0.TabStop = True
        Me.opStart0.Text = "hosszrl"
        Me.opStart0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(261, 31)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Az lehets legksbbi htszg el tur? Az egyes tramvonalak ind"& _
            "idejnek megfelel a 0.00 perc."
        '
        'op2
        '
        Me.op2.AutoSize = True
        Me.op2.Location = New System.Drawing.Point(22, 187)
        Me.op2.Name = "op2"
        Me.op2.Size = New System.Drawing.Size(224, 17)
        Me.op2.TabIndex = 47
        Me.op2.Text = "A megadott hrom mezben rgztett sorrend"
        Me.op2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.op2.UseVisualStyleBackColor = True
        '
        'op1
        '
        Me.op1.AutoSize = True
        Me.op1.Location = New System.Drawing.Point(22, 165)
        Me.op1.Name = "op1"
        Me.op1.Size = New System.Drawing.Size(217, 17)
        Me.op1.TabIndex = 46
        Me.op1.Text = "Az egyetlen megadott mez alapjn"
        Me.op1.UseVisualStyleBackColor = True
        '
        'op0
        '
        Me.op0.Checked = True
        Me.op0.Location = New System.Drawing.Point(22, 132)
        Me.op0.Name = "op0"
        Me.op0.Size = New System.Drawing.Size(252, 33)
        Me.op0.TabIndex = 45
        Me.op0.TabStop = True
        Me.op0.Text = "Sorrendet nem ad meg a felhasznl"
        Me.op0.UseVisualStyleBackColor = True
        '
        'cmbIdField
        '
        Me.cmbIdField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIdField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIdField.Location = New System.Drawing.Point(129, 104)
        Me.cmbIdField.Name = "cmbIdField"
        Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIdField.Size = New System.Drawing.Size(125, 22)
        Me.cmbIdField.TabIndex = 44
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 107)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "Azonost mez"
        '
        'labMTo
        '
        Me.labMTo.AutoSize = True
        Me.labMTo.Location = New System.Drawing.Point(17, 267)
        Me.labMTo.Name = "labMTo"
        Me.labMTo.Size = New System.Drawing.Size(89, 13)
        Me.labMTo.TabIndex = 42
        Me.labMTo.Text = "Kocsihelyek, ide"
        Me.labMTo.Visible = False
        '
        'labMFrom
        '
        Me.labMFrom.AutoSize = True
        Me.labMFrom.Location = New System.Drawing.Point(17, 240)
        Me.labMFrom.Name = "labMFrom"
        Me.labMFrom.Size = New System.Drawing.Size(99, 13)
        Me.labMFrom.TabIndex = 41
        Me.labMFrom.Text = "Kocsihelyek, onnan"
        Me.labMFrom.Visible = False
        '
        'labM
        '
        Me.labM.AutoSize = True
        Me.labM.Location = New System.Drawing.Point(19, 213)
        Me.labM.Name = "labM"
        Me.labM.Size = New System.Drawing.Size(73, 13)
        Me.labM.TabIndex = 40
        Me.labM.Text = "Kocsihelyek - "
        Me.labM.Visible = False
        '
        'cmbMTo
        '
        Me.cmbMTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMTo.FormattingEnabled = True
        Me.cmbMTo.Location = New System.Drawing.Point(129, 264)
        Me.cmbMTo.Name = "cmbMTo"
        Me.cmbMTo.Size = New System.Drawing.Size(125, 21)
        Me.cmbMTo.TabIndex = 19
        Me.cmbMTo.Visible = False
        '
        'cmbMFrom
        '
        Me.cmbMFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMFrom.FormattingEnabled = True
        Me.cmbMFrom.Location = New System.Drawing.Point(129, 237)
        Me.cmbMFrom.Name = "cmbMFrom"
        Me.cmbMFrom.Size = New System.Drawing.Size(125, 21)
        Me.cmbMFrom.TabIndex = 17
        Me.cmbMFrom.Visible = False
        '
        'cmbM
        '
        Me.cmbM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbM.FormattingEnabled = True
        Me.cmbM.Location = New System.Drawing.Point(129, 210)
        Me.cmbM.Name = "cmbM"
        Me.cmbM.Size = New System.Drawing.Size(125, 21)
        Me.cmbM.TabIndex = 17
        Me.cmbM.Visible = False
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 68)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(234, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(271, 65)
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
        Me.Label2.Location = New System.Drawing.Point(17, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Kimeneti fjl"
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
        Me.Label1.Text = "Bemeneti fjl"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(306, 467)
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
        Me.helpBrowser.Size = New System.Drawing.Size(300, 461)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 527)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Futtats"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(195, 526)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Bezrs"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 502)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "mezk"
        '
        'CreateRoutesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 551)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 300)
        Me.Name = "CreateRoutesWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "tvonalak ltrehozsa"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.grDir.ResumeLayout(False)
        Me.grDir.PerformLayout()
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
    Friend WithEvents cmbMTo As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMFrom As System.Windows.Forms.ComboBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmbM As System.Windows.Forms.ComboBox
    Friend WithEvents labMTo As System.Windows.Forms.Label
    Friend WithEvents labMFrom As System.Windows.Forms.Label
    Friend WithEvents labM As System.Windows.Forms.Label
    Friend WithEvents op2 As System.Windows.Forms.RadioButton
    Friend WithEvents op1 As System.Windows.Forms.RadioButton
    Friend WithEvents op0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkSelected As System.Windows.Forms.CheckBox
    Friend WithEvents grDir As System.Windows.Forms.GroupBox
    Friend WithEvents opStart3 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart2 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart1 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart0 As System.Windows.Forms.RadioButton
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents labMax As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
End Class
