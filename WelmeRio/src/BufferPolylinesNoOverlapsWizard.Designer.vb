<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BufferPolylinesNoOverlapsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BufferPolylinesNoOverlapsWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.fraMinDistBetween = New System.Windows.Forms.GroupBox()
        Me.cmbPrecision = New System.Windows.Forms.ComboBox()
        Me.fraMinDist = New System.Windows.Forms.GroupBox()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.txtBufferDist = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbPgIDField = New System.Windows.Forms.ComboBox()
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
        Me.cmbBufferField = New System.Windows.Forms.ComboBox()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.fraMinDistBetween.SuspendLayout()
        Me.fraMinDist.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.tabWiz.Size = New System.Drawing.Size(314, 404)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.fraMinDistBetween)
        Me.TabPage1.Controls.Add(Me.fraMinDist)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.cmdInputLayer)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbLay)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(306, 378)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Options"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'fraMinDistBetween
        '
        Me.fraMinDistBetween.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraMinDistBetween.Controls.Add(Me.cmbPrecision)
        Me.fraMinDistBetween.Location = New System.Drawing.Point(20, 313)
        Me.fraMinDistBetween.Name = "fraMinDistBetween"
        Me.fraMinDistBetween.Size = New System.Drawing.Size(274, 54)
        Me.fraMinDistBetween.TabIndex = 33
        Me.fraMinDistBetween.TabStop = False
        Me.fraMinDistBetween.Text = "Precision"
        '
        'cmbPrecision
        '
        Me.cmbPrecision.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrecision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrecision.FormattingEnabled = True
        Me.cmbPrecision.Location = New System.Drawing.Point(6, 19)
        Me.cmbPrecision.Name = "cmbPrecision"
        Me.cmbPrecision.Size = New System.Drawing.Size(252, 21)
        Me.cmbPrecision.TabIndex = 40
        '
        'fraMinDist
        '
        Me.fraMinDist.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraMinDist.Controls.Add(Me.lblUnits)
        Me.fraMinDist.Controls.Add(Me.txtBufferDist)
        Me.fraMinDist.Location = New System.Drawing.Point(20, 198)
        Me.fraMinDist.Name = "fraMinDist"
        Me.fraMinDist.Size = New System.Drawing.Size(274, 49)
        Me.fraMinDist.TabIndex = 32
        Me.fraMinDist.TabStop = False
        Me.fraMinDist.Text = "Buffer Distance"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(117, 21)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 37
        Me.lblUnits.Text = "units"
        '
        'txtBufferDist
        '
        Me.txtBufferDist.Location = New System.Drawing.Point(13, 18)
        Me.txtBufferDist.Name = "txtBufferDist"
        Me.txtBufferDist.Size = New System.Drawing.Size(78, 20)
        Me.txtBufferDist.TabIndex = 0
        Me.txtBufferDist.Text = "0.0"
        Me.txtBufferDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmbPgIDField)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 139)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 53)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parent ID Field"
        '
        'cmbPgIDField
        '
        Me.cmbPgIDField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPgIDField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPgIDField.FormattingEnabled = True
        Me.cmbPgIDField.Location = New System.Drawing.Point(6, 19)
        Me.cmbPgIDField.Name = "cmbPgIDField"
        Me.cmbPgIDField.Size = New System.Drawing.Size(252, 21)
        Me.cmbPgIDField.TabIndex = 17
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 98)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(234, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(271, 95)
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
        Me.cmdInputLayer.Location = New System.Drawing.Point(271, 45)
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
        Me.Label2.Text = "Save result as"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = True
        Me.cmbLay.Location = New System.Drawing.Point(20, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(234, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 29)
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
        Me.TabPage2.Size = New System.Drawing.Size(306, 352)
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
        Me.helpBrowser.Size = New System.Drawing.Size(300, 346)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 438)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Run"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(195, 437)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 413)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmbBufferField)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 253)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(274, 54)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Buffer Distance Field"
        '
        'cmbBufferField
        '
        Me.cmbBufferField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBufferField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBufferField.FormattingEnabled = True
        Me.cmbBufferField.Location = New System.Drawing.Point(6, 19)
        Me.cmbBufferField.Name = "cmbBufferField"
        Me.cmbBufferField.Size = New System.Drawing.Size(252, 21)
        Me.cmbBufferField.TabIndex = 18
        '
        'BufferPolylinesNoOverlapsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 462)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 300)
        Me.Name = "BufferPolylinesNoOverlapsWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Buffer Polylines No Overlaps Wizard"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.fraMinDistBetween.ResumeLayout(False)
        Me.fraMinDist.ResumeLayout(False)
        Me.fraMinDist.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdInputLayer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLay As ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdResult As Button
    Friend WithEvents txtResult As TextBox
    Friend WithEvents cmbPgIDField As ComboBox
    Friend WithEvents labMessage As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblUnits As Label
    Friend WithEvents fraMinDist As GroupBox
    Friend WithEvents txtBufferDist As TextBox
    Friend WithEvents fraMinDistBetween As GroupBox
    Friend WithEvents cmbPrecision As ComboBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cmbBufferField As ComboBox
End Class
