<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckForLoopsWizard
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
        Me.tabWiz.Size = New System.Drawing.Size(315, 327)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputNetwork)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 301)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Input data"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 90)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 54
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.Image = Global.App.ButtonImages.open
        Me.cmdResult.Location = New System.Drawing.Point(267, 88)
        Me.cmdResult.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResult.Name = "cmdResult"
        Me.cmdResult.Size = New System.Drawing.Size(23, 23)
        Me.cmdResult.TabIndex = 27
        Me.cmdResult.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Out file name"
        '
        'txtInputNetwork
        '
        Me.txtInputNetwork.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInputNetwork.Enabled = False
        Me.txtInputNetwork.Location = New System.Drawing.Point(20, 34)
        Me.txtInputNetwork.Name = "txtInputNetwork"
        Me.txtInputNetwork.Size = New System.Drawing.Size(235, 20)
        Me.txtInputNetwork.TabIndex = 16
        '
        'cmdInputNetwork
        '
        Me.cmdInputNetwork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInputNetwork.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdInputNetwork.Image = Global.App.ButtonImages.open
        Me.cmdInputNetwork.Location = New System.Drawing.Point(267, 34)
        Me.cmdInputNetwork.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.Name = "cmdInputNetwork"
        Me.cmdInputNetwork.Size = New System.Drawing.Size(23, 23)
        Me.cmdInputNetwork.TabIndex = 14
        Me.cmdInputNetwork.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Input network"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 301)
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
        Me.helpBrowser.Size = New System.Drawing.Size(301, 295)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 361)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "Run"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 360)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 336)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "labMessage"
        '
        'CheckForLoopsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 385)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "CheckForLoopsWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Check for loops"
        Me.tabWiz.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabWiz As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdFinish As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents helpBrowser As WebBrowser
    Friend WithEvents cmdInputNetwork As Button
    Friend WithEvents txtInputNetwork As TextBox
    Friend WithEvents labMessage As Label
    Friend WithEvents cmdResult As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents txtResult As TextBox
End Class
