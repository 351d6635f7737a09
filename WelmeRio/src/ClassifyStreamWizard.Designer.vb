Imports App

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClassifyStreamWizard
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
        Me.tabWiz = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.opStrahler = New System.Windows.Forms.RadioButton()
        Me.opShreve = New System.Windows.Forms.RadioButton()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResult = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInputNetwork = New System.Windows.Forms.TextBox()
        Me.cmdInputNetwork = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.helpBrowser = New System.Windows.Forms.WebBrowser()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.labMessage = New System.Windows.Forms.Label()
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.tabWiz.Name = StringTable.Lookup(44971)
        Me.tabWiz.SelectedIndex = 0
        Me.tabWiz.Size = New System.Drawing.Size(315, 275)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputNetwork)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = StringTable.Lookup(21497)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 249)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = StringTable.Lookup(44984)
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.opStrahler)
        Me.GroupBox2.Controls.Add(Me.opShreve)
        Me.GroupBox2.Location = New System.Drawing.Point(20, 130)
        Me.GroupBox2.Name = StringTable.Lookup(15488)
        Me.GroupBox2.Size = New System.Drawing.Size(270, 73)
        Me.GroupBox2.TabIndex = 66
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = StringTable.Lookup(81127)
        '
        'opStrahler
        '
        Me.opStrahler.AutoSize = True
        Me.opStrahler.Location = New System.Drawing.Point(11, 42)
        Me.opStrahler.Name = StringTable.Lookup(81156)
        Me.opStrahler.Size = New System.Drawing.Size(61, 17)
        Me.opStrahler.TabIndex = 1
        Me.opStrahler.Text = StringTable.Lookup(81177)
        Me.opStrahler.UseVisualStyleBackColor = True
        '
        'opShreve
        '
        Me.opShreve.AutoSize = True
        Me.opShreve.Checked = True
        Me.opShreve.Location = New System.Drawing.Point(11, 19)
        Me.opShreve.Name = StringTable.Lookup(81194)
        Me.opShreve.Size = New System.Drawing.Size(59, 17)
        Me.opShreve.TabIndex = 0
        Me.opShreve.TabStop = True
        Me.opShreve.Text = StringTable.Lookup(81211)
        Me.opShreve.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 90)
        Me.txtResult.Name = StringTable.Lookup(22467)
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 54
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.Image = ButtonImages.Save
        Me.cmdResult.Location = New System.Drawing.Point(267, 88)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = StringTable.Lookup(45120)
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 27
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 72)
        Me.Label3.Name = StringTable.Lookup(17589)
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = StringTable.Lookup(45205)
        '
        'txtInputNetwork
        '
        Me.txtInputNetwork.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputNetwork.Enabled = False
        Me.txtInputNetwork.Location = New System.Drawing.Point(20, 34)
        Me.txtInputNetwork.Name = StringTable.Lookup(80381)
        Me.txtInputNetwork.Size = New System.Drawing.Size(235, 20)
        Me.txtInputNetwork.TabIndex = 16
        '
        'cmdInputNetwork
        '
        Me.cmdInputNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputNetwork.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdInputNetwork.Image = ButtonImages.open
        Me.cmdInputNetwork.Location = New System.Drawing.Point(267, 34)
        Me.cmdInputNetwork.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.Name = StringTable.Lookup(80498)
        Me.cmdInputNetwork.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.TabIndex = 14
        Me.cmdInputNetwork.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 17)
        Me.Label2.Name = StringTable.Lookup(16912)
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = StringTable.Lookup(80529)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = StringTable.Lookup(21527)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 249)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = StringTable.Lookup(25833)
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'helpBrowser
        '
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(3, 3)
        Me.helpBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = StringTable.Lookup(26093)
        Me.helpBrowser.Size = New System.Drawing.Size(301, 243)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 309)
        Me.cmdFinish.Name = StringTable.Lookup(45266)
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = StringTable.Lookup(935)
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 308)
        Me.cmdClose.Name = StringTable.Lookup(17929)
        Me.cmdClose.Size = New System.Drawing.Size(121, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = StringTable.Lookup(14275)
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'labMessage
        '
        Me.labMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labMessage.AutoSize = True
        Me.labMessage.BackColor = System.Drawing.SystemColors.HighlightText
        Me.labMessage.ForeColor = System.Drawing.Color.Red
        Me.labMessage.Location = New System.Drawing.Point(12, 284)
        Me.labMessage.Name = StringTable.Lookup(45285)
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = StringTable.Lookup(45306)
        '
        'ClassifyStreamWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 333)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = StringTable.Lookup(81224)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = StringTable.Lookup(33098)
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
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
    Friend WithEvents cmdInputNetwork As System.Windows.Forms.Button
    Friend WithEvents txtInputNetwork As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents Label3 As Label
    Friend WithEvents txtResult As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents opStrahler As RadioButton
    Friend WithEvents opShreve As RadioButton
End Class
