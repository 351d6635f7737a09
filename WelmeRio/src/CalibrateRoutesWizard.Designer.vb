<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrateRoutesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrateRoutesWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbM = New System.Windows.Forms.ComboBox()
        Me.op1 = New System.Windows.Forms.RadioButton()
        Me.op0 = New System.Windows.Forms.RadioButton()
        Me.cmbPointLinkField = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbRouteIdField = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.txtTolerance = New System.Windows.Forms.TextBox()
        Me.cmdRefLayer = New System.Windows.Forms.Button()
        Me.cmbRefLay = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAfter = New System.Windows.Forms.CheckBox()
        Me.chkBetween = New System.Windows.Forms.CheckBox()
        Me.chkBefore = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreGaps = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.opStart1 = New System.Windows.Forms.RadioButton()
        Me.opStart0 = New System.Windows.Forms.RadioButton()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.tabWiz.Size = New System.Drawing.Size(312, 534)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.chkIgnoreGaps)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.cmbPointLinkField)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.cmbRouteIdField)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.lblUnits)
        Me.TabPage1.Controls.Add(Me.txtTolerance)
        Me.TabPage1.Controls.Add(Me.cmdRefLayer)
        Me.TabPage1.Controls.Add(Me.cmbRefLay)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(304, 508)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Input"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cmbM)
        Me.GroupBox3.Controls.Add(Me.op1)
        Me.GroupBox3.Controls.Add(Me.op0)
        Me.GroupBox3.Location = New System.Drawing.Point(20, 238)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(278, 67)
        Me.GroupBox3.TabIndex = 45
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Values measurement"
        '
        'cmbM
        '
        Me.cmbM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbM.BackColor = System.Drawing.SystemColors.Window
        Me.cmbM.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbM.Location = New System.Drawing.Point(6, 42)
        Me.cmbM.Name = "cmbM"
        Me.cmbM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbM.Size = New System.Drawing.Size(159, 22)
        Me.cmbM.TabIndex = 32
        '
        'op1
        '
        Me.op1.AutoSize = True
        Me.op1.Location = New System.Drawing.Point(133, 19)
        Me.op1.Name = "op1"
        Me.op1.Size = New System.Drawing.Size(110, 17)
        Me.op1.TabIndex = 26
        Me.op1.Text = "M link reference"
        Me.op1.UseVisualStyleBackColor = True
        '
        'op0
        '
        Me.op0.AutoSize = True
        Me.op0.Checked = True
        Me.op0.Location = New System.Drawing.Point(7, 19)
        Me.op0.Name = "op0"
        Me.op0.Size = New System.Drawing.Size(89, 17)
        Me.op0.TabIndex = 25
        Me.op0.TabStop = True
        Me.op0.Text = "M link input"
        Me.op0.UseVisualStyleBackColor = True
        '
        'cmbPointLinkField
        '
        Me.cmbPointLinkField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPointLinkField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointLinkField.FormattingEnabled = True
        Me.cmbPointLinkField.Location = New System.Drawing.Point(110, 211)
        Me.cmbPointLinkField.Name = "cmbPointLinkField"
        Me.cmbPointLinkField.Size = New System.Drawing.Size(159, 21)
        Me.cmbPointLinkField.TabIndex = 44
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 214)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 13)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "Reference link"
        '
        'cmbRouteIdField
        '
        Me.cmbRouteIdField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRouteIdField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRouteIdField.FormattingEnabled = True
        Me.cmbRouteIdField.Location = New System.Drawing.Point(110, 182)
        Me.cmbRouteIdField.Name = "cmbRouteIdField"
        Me.cmbRouteIdField.Size = New System.Drawing.Size(159, 21)
        Me.cmbRouteIdField.TabIndex = 42
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Route ID field:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Search tolerance"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(238, 152)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 36
        Me.lblUnits.Text = "Units"
        '
        'txtTolerance
        '
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(123, 149)
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(109, 20)
        Me.txtTolerance.TabIndex = 35
        '
        'cmdRefLayer
        '
        Me.cmdRefLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefLayer.Image = CType(resources.GetObject("cmdRefLayer.Image"), System.Drawing.Image)
        Me.cmdRefLayer.Location = New System.Drawing.Point(275, 116)
        Me.cmdRefLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.Name = "cmdRefLayer"
        Me.cmdRefLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdRefLayer.TabIndex = 33
        Me.cmdRefLayer.UseVisualStyleBackColor = True
        '
        'cmbRefLay
        '
        Me.cmbRefLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRefLay.FormattingEnabled = True
        Me.cmbRefLay.Location = New System.Drawing.Point(20, 118)
        Me.cmbRefLay.Name = "cmbRefLay"
        Me.cmbRefLay.Size = New System.Drawing.Size(249, 21)
        Me.cmbRefLay.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(117, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Reference line layer"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 69)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(249, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(275, 66)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(275, 18)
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
        Me.Label2.Text = "Output layer"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 20)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(249, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input layer:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(304, 464)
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
        Me.helpBrowser.Size = New System.Drawing.Size(298, 458)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 572)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(181, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Finish"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(193, 571)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 543)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 23
        Me.labMessage.Text = "Message"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkAfter)
        Me.GroupBox2.Controls.Add(Me.chkBetween)
        Me.GroupBox2.Controls.Add(Me.chkBefore)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 371)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(278, 88)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Points to calibrate"
        '
        'chkAfter
        '
        Me.chkAfter.AutoSize = True
        Me.chkAfter.Checked = True
        Me.chkAfter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAfter.Location = New System.Drawing.Point(10, 66)
        Me.chkAfter.Name = "chkAfter"
        Me.chkAfter.Size = New System.Drawing.Size(193, 17)
        Me.chkAfter.TabIndex = 2
        Me.chkAfter.Text = "After last route point of route point"
        Me.chkAfter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkAfter.UseVisualStyleBackColor = True
        '
        'chkBetween
        '
        Me.chkBetween.AutoSize = True
        Me.chkBetween.Checked = True
        Me.chkBetween.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBetween.Location = New System.Drawing.Point(10, 41)
        Me.chkBetween.Name = "chkBetween"
        Me.chkBetween.Size = New System.Drawing.Size(210, 17)
        Me.chkBetween.TabIndex = 1
        Me.chkBetween.Text = "Between two route  points of a route"
        Me.chkBetween.UseVisualStyleBackColor = True
        '
        'chkBefore
        '
        Me.chkBefore.AutoSize = True
        Me.chkBefore.Checked = True
        Me.chkBefore.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBefore.Location = New System.Drawing.Point(10, 18)
        Me.chkBefore.Name = "chkBefore"
        Me.chkBefore.Size = New System.Drawing.Size(202, 17)
        Me.chkBefore.TabIndex = 0
        Me.chkBefore.Text = "Before first route point of a route"
        Me.chkBefore.UseVisualStyleBackColor = True
        '
        'chkIgnoreGaps
        '
        Me.chkIgnoreGaps.Location = New System.Drawing.Point(20, 465)
        Me.chkIgnoreGaps.Name = "chkIgnoreGaps"
        Me.chkIgnoreGaps.Size = New System.Drawing.Size(264, 34)
        Me.chkIgnoreGaps.TabIndex = 47
        Me.chkIgnoreGaps.Text = "Ignore gap between selected route"
        Me.chkIgnoreGaps.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.opStart1)
        Me.GroupBox1.Controls.Add(Me.opStart0)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 311)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(279, 54)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Route starts"
        '
        'opStart1
        '
        Me.opStart1.AutoSize = True
        Me.opStart1.Location = New System.Drawing.Point(9, 33)
        Me.opStart1.Name = "opStart1"
        Me.opStart1.Size = New System.Drawing.Size(177, 17)
        Me.opStart1.TabIndex = 29
        Me.opStart1.TabStop = True
        Me.opStart1.Text = "From calibrated route points field"
        Me.opStart1.UseVisualStyleBackColor = True
        '
        'opStart0
        '
        Me.opStart0.AutoSize = True
        Me.opStart0.Checked = True
        Me.opStart0.Location = New System.Drawing.Point(9, 14)
        Me.opStart0.Name = "opStart0"
        Me.opStart0.Size = New System.Drawing.Size(215, 17)
        Me.opStart0.TabIndex = 28
        Me.opStart0.TabStop = True
        Me.opStart0.Text = "From selected route points otherwise 0 "
        Me.opStart0.UseVisualStyleBackColor = True
        '
        'CalibrateRoutesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(317, 596)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "CalibrateRoutesWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "VelriVan for calibrate routes with points"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents cmdRefLayer As System.Windows.Forms.Button
    Friend WithEvents cmbRefLay As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
    Friend WithEvents cmbRouteIdField As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbPointLinkField As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmbM As System.Windows.Forms.ComboBox
    Friend WithEvents op1 As System.Windows.Forms.RadioButton
    Friend WithEvents op0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAfter As System.Windows.Forms.CheckBox
    Friend WithEvents chkBetween As System.Windows.Forms.CheckBox
    Friend WithEvents chkBefore As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreGaps As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opStart1 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart0 As System.Windows.Forms.RadioButton
End Class
