<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConcatenateEventsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConcatenateEventsWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.MToLabel = New System.Windows.Forms.Label()
        Me.labMFrom = New System.Windows.Forms.Label()
        Me.MLabel = New System.Windows.Forms.Label()
        Me.MToBox = New System.Windows.Forms.ComboBox()
        Me.cmbMFrom = New System.Windows.Forms.ComboBox()
        Me.cmbDissolveField = New System.Windows.Forms.ComboBox()
        Me.cmbEventField = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdGetEventTable = New System.Windows.Forms.Button()
        Me.cmbEventTable = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabWiz
        '
        Me.tabWiz.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabWiz.Controls.Add(Me.TabPage1)
        Me.tabWiz.Controls.Add(Me.TabPage2)
        Me.tabWiz.Location = New System.Drawing.Point(2, 6)
        Me.tabWiz.Name = "tabWiz"
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(312, 294)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.MToLabel)
        Me.TabPage1.Controls.Add(Me.labMFrom)
        Me.TabPage1.Controls.Add(Me.MLabel)
        Me.TabPage1.Controls.Add(Me.MToBox)
        Me.TabPage1.Controls.Add(Me.cmbMFrom)
        Me.TabPage1.Controls.Add(Me.cmbDissolveField)
        Me.TabPage1.Controls.Add(Me.cmbEventField)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.cmdGetEventTable)
        Me.TabPage1.Controls.Add(Me.cmbEventTable)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(304, 268)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Definition"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'MToLabel
        '
        Me.MToLabel.AutoSize = True
        Me.MToLabel.Location = New System.Drawing.Point(17, 215)
        Me.MToLabel.Name = "MToLabel"
        Me.MToLabel.Size = New System.Drawing.Size(89, 13)
        Me.MToLabel.TabIndex = 51
        Me.MToLabel.Text = "Measure Field To"
        '
        'labMFrom
        '
        Me.labMFrom.AutoSize = True
        Me.labMFrom.Location = New System.Drawing.Point(17, 188)
        Me.labMFrom.Name = "labMFrom"
        Me.labMFrom.Size = New System.Drawing.Size(99, 13)
        Me.labMFrom.TabIndex = 50
        Me.labMFrom.Text = "Measure Field From"
        '
        'MLabel
        '
        Me.MLabel.AutoSize = True
        Me.MLabel.Location = New System.Drawing.Point(17, 161)
        Me.MLabel.Name = "MLabel"
        Me.MLabel.Size = New System.Drawing.Size(72, 13)
        Me.MLabel.TabIndex = 49
        Me.MLabel.Text = "Dissolve Field"
        '
        'MToBox
        '
        Me.MToBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MToBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MToBox.FormattingEnabled = True
        Me.MToBox.Location = New System.Drawing.Point(144, 212)
        Me.MToBox.Name = "MToBox"
        Me.MToBox.Size = New System.Drawing.Size(125, 21)
        Me.MToBox.TabIndex = 48
        '
        'cmbMFrom
        '
        Me.cmbMFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMFrom.FormattingEnabled = True
        Me.cmbMFrom.Location = New System.Drawing.Point(144, 185)
        Me.cmbMFrom.Name = "cmbMFrom"
        Me.cmbMFrom.Size = New System.Drawing.Size(125, 21)
        Me.cmbMFrom.TabIndex = 46
        '
        'cmbDissolveField
        '
        Me.cmbDissolveField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDissolveField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDissolveField.FormattingEnabled = True
        Me.cmbDissolveField.Location = New System.Drawing.Point(144, 158)
        Me.cmbDissolveField.Name = "cmbDissolveField"
        Me.cmbDissolveField.Size = New System.Drawing.Size(125, 21)
        Me.cmbDissolveField.TabIndex = 47
        '
        'cmbEventField
        '
        Me.cmbEventField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEventField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEventField.FormattingEnabled = True
        Me.cmbEventField.Location = New System.Drawing.Point(110, 119)
        Me.cmbEventField.Name = "cmbEventField"
        Me.cmbEventField.Size = New System.Drawing.Size(159, 21)
        Me.cmbEventField.TabIndex = 44
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 122)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 43
        Me.Label6.Text = "Event løbe field"
        '
        'cmdGetEventTable
        '
        Me.cmdGetEventTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGetEventTable.Image = CType(resources.GetObject("cmdGetEventTable.Image"), System.Drawing.Image)
        Me.cmdGetEventTable.Location = New System.Drawing.Point(275, 26)
        Me.cmdGetEventTable.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdGetEventTable.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdGetEventTable.Name = "cmdGetEventTable"
        Me.cmdGetEventTable.Size = New System.Drawing.Size(23, 23)
        Me.cmdGetEventTable.TabIndex = 33
        Me.cmdGetEventTable.UseVisualStyleBackColor = True
        '
        'cmbEventTable
        '
        Me.cmbEventTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEventTable.FormattingEnabled = True
        Me.cmbEventTable.Location = New System.Drawing.Point(20, 28)
        Me.cmbEventTable.Name = "cmbEventTable"
        Me.cmbEventTable.Size = New System.Drawing.Size(249, 21)
        Me.cmbEventTable.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Event Table:"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 79)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(249, 20)
        Me.txtResult.TabIndex = 16
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(275, 76)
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
        Me.Label2.Location = New System.Drawing.Point(17, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Result Table:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(304, 370)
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
        Me.helpBrowser.Size = New System.Drawing.Size(298, 364)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 332)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(181, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "&Finish"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(193, 331)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "&Exit"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 303)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 23
        Me.labMessage.Text = "Message"
        '
        'ConcatenateEventsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(317, 356)
        Me.Controls.Add(Me.labMessage)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "ConcatenateEventsWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Concatenate Route Events Wizard"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmdGetEventTable As System.Windows.Forms.Button
    Friend WithEvents cmbEventTable As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbEventField As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MToLabel As System.Windows.Forms.Label
    Friend WithEvents labMFrom As System.Windows.Forms.Label
    Friend WithEvents MLabel As System.Windows.Forms.Label
    Friend WithEvents MToBox As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMFrom As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDissolveField As System.Windows.Forms.ComboBox
End Class
