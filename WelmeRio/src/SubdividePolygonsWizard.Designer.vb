<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SubdividePolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SubdividePolygonsWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.panDissolve = New System.Windows.Forms.Panel
        Me.cmbDisFields = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmd1 = New System.Windows.Forms.Button
        Me.lst2 = New System.Windows.Forms.ListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtNumSubdivisions = New System.Windows.Forms.TextBox
        Me.chkNumField = New System.Windows.Forms.CheckBox
        Me.cmbNumSubdivisionsField = New System.Windows.Forms.ComboBox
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
        Me.panDissolve.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(314, 378)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = true
        Me.TabPage1.Controls.Add(Me.panDissolve)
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
        Me.TabPage1.Size = New System.Drawing.Size(306, 352)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Parameters"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'panDissolve
        '
        Me.panDissolve.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.panDissolve.Controls.Add(Me.cmbDisFields)
        Me.panDissolve.Controls.Add(Me.Label5)
        Me.panDissolve.Controls.Add(Me.cmd1)
        Me.panDissolve.Controls.Add(Me.lst2)
        Me.panDissolve.Location = New System.Drawing.Point(6, 214)
        Me.panDissolve.Name = "panDissolve"
        Me.panDissolve.Size = New System.Drawing.Size(294, 129)
        Me.panDissolve.TabIndex = 31
        '
        'cmbDisFields
        '
        Me.cmbDisFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbDisFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisFields.FormattingEnabled = true
        Me.cmbDisFields.Location = New System.Drawing.Point(3, 23)
        Me.cmbDisFields.Name = "cmbDisFields"
        Me.cmbDisFields.Size = New System.Drawing.Size(266, 21)
        Me.cmbDisFields.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(2, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(153, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Attributes names to preserve"
        '
        'cmd1
        '
        Me.cmd1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmd1.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1.Enabled = false
        Me.cmd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmd1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1.Image = Global.App.ButtonImages.delete
        Me.cmd1.Location = New System.Drawing.Point(266, 49)
        Me.cmd1.Name = "cmd1"
        Me.cmd1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd1.Size = New System.Drawing.Size(25, 25)
        Me.cmd1.TabIndex = 30
        Me.cmd1.UseVisualStyleBackColor = false
        '
        'lst2
        '
        Me.lst2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lst2.BackColor = System.Drawing.SystemColors.Window
        Me.lst2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lst2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst2.ItemHeight = 14
        Me.lst2.Location = New System.Drawing.Point(3, 50)
        Me.lst2.Name = "lst2"
        Me.lst2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst2.Size = New System.Drawing.Size(262, 74)
        Me.lst2.TabIndex = 28
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtNumSubdivisions)
        Me.GroupBox1.Controls.Add(Me.chkNumField)
        Me.GroupBox1.Controls.Add(Me.cmbNumSubdivisionsField)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 71)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Number of subdivisions"
        '
        'txtNumSubdivisions
        '
        Me.txtNumSubdivisions.Location = New System.Drawing.Point(6, 45)
        Me.txtNumSubdivisions.Name = "txtNumSubdivisions"
        Me.txtNumSubdivisions.Size = New System.Drawing.Size(77, 20)
        Me.txtNumSubdivisions.TabIndex = 28
        Me.txtNumSubdivisions.Text = "1"
        Me.txtNumSubdivisions.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkNumField
        '
        Me.chkNumField.AutoSize = true
        Me.chkNumField.Location = New System.Drawing.Point(120, 19)
        Me.chkNumField.Name = "chkNumField"
        Me.chkNumField.Size = New System.Drawing.Size(71, 17)
        Me.chkNumField.TabIndex = 29
        Me.chkNumField.Text = "Use Field"
        Me.chkNumField.UseVisualStyleBackColor = true
        '
        'cmbNumSubdivisionsField
        '
        Me.cmbNumSubdivisionsField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbNumSubdivisionsField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNumSubdivisionsField.FormattingEnabled = true
        Me.cmbNumSubdivisionsField.Location = New System.Drawing.Point(120, 45)
        Me.cmbNumSubdivisionsField.Name = "cmbNumSubdivisionsField"
        Me.cmbNumSubdivisionsField.Size = New System.Drawing.Size(138, 21)
        Me.cmbNumSubdivisionsField.TabIndex = 17
        Me.cmbNumSubdivisionsField.Visible = false
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = false
        Me.txtResult.Location = New System.Drawing.Point(20, 98)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(234, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"),System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(271, 95)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 14
        Me.cmdResult.UseVisualStyleBackColor = true
        '
        'cmdInputLayer
        '
        Me.cmdInputLayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdInputLayer.Image = CType(resources.GetObject("cmdInputLayer.Image"),System.Drawing.Image)
        Me.cmdInputLayer.Location = New System.Drawing.Point(271, 45)
        Me.cmdInputLayer.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.Name = "cmdInputLayer"
        Me.cmdInputLayer.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputLayer.TabIndex = 10
        Me.cmdInputLayer.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(17, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output Layer"
        '
        'cmbLay
        '
        Me.cmbLay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbLay.FormattingEnabled = true
        Me.cmbLay.Location = New System.Drawing.Point(20, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.Size = New System.Drawing.Size(234, 21)
        Me.cmbLay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = true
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
        Me.TabPage2.UseVisualStyleBackColor = true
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
        Me.helpBrowser.TabStop = false
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = false
        Me.cmdFinish.Location = New System.Drawing.Point(6, 412)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(183, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Do It !"
        Me.cmdFinish.UseVisualStyleBackColor = true
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = true
        Me.cmdClose.Location = New System.Drawing.Point(195, 411)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close "
        Me.cmdClose.UseVisualStyleBackColor = true
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = true
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 387)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'SubdividePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(319, 436)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(335, 475)
        Me.Name = "SubdividePolygonsWizard"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.Text = "Subdivide polygons"
        Me.tabWiz.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.TabPage1.PerformLayout
        Me.panDissolve.ResumeLayout(false)
        Me.panDissolve.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.TabPage2.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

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
    Friend WithEvents cmbNumSubdivisionsField As System.Windows.Forms.ComboBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNumSubdivisions As System.Windows.Forms.TextBox
    Friend WithEvents chkNumField As System.Windows.Forms.CheckBox
    Friend WithEvents panDissolve As System.Windows.Forms.Panel
    Friend WithEvents cmbDisFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
End Class
