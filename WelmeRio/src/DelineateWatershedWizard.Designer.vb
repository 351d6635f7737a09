Imports System.Diagnostics.CodeAnalysis
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DelineateWatershedWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DelineateWatershedWizard))
        Me.tabWiz = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.cmdSelectBarrier = New System.Windows.Forms.Button
        Me.cmbBarrier = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResult = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtInputNetwork = New System.Windows.Forms.TextBox
        Me.cmdInputNetwork = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.helpBrowser = New System.Windows.Forms.WebBrowser
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.labMessage = New System.Windows.Forms.Label
        Me.txtOutSinks = New System.Windows.Forms.TextBox
        Me.cmdResultSinks = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabWiz.SuspendLayout()
        Me.TabPage1.SuspendLayout()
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
        Me.tabWiz.Size = New System.Drawing.Size(315, 424)
        Me.tabWiz.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.txtOutSinks)
        Me.TabPage1.Controls.Add(Me.cmdResultSinks)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cmdSelectBarrier)
        Me.TabPage1.Controls.Add(Me.cmbBarrier)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtResult)
        Me.TabPage1.Controls.Add(Me.cmdResult)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtInputNetwork)
        Me.TabPage1.Controls.Add(Me.cmdInputNetwork)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(307, 398)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Steps"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cmdSelectBarrier
        '
        Me.cmdSelectBarrier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectBarrier.Image = CType(resources.GetObject("cmdSelectBarrier.Image"), System.Drawing.Image)
        Me.cmdSelectBarrier.Location = New System.Drawing.Point(267, 182)
        Me.cmdSelectBarrier.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.Name = "cmdSelectBarrier"
        Me.cmdSelectBarrier.Size = New System.Drawing.Size(23, 23)
        Me.cmdSelectBarrier.TabIndex = 57
        Me.cmdSelectBarrier.UseVisualStyleBackColor = True
        '
        'cmbBarrier
        '
        Me.cmbBarrier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarrier.FormattingEnabled = True
        Me.cmbBarrier.Location = New System.Drawing.Point(20, 182)
        Me.cmbBarrier.Name = "cmbBarrier"
        Me.cmbBarrier.Size = New System.Drawing.Size(235, 21)
        Me.cmbBarrier.TabIndex = 56
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 166)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "Barrier (Optional):"
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Enabled = False
        Me.txtResult.Location = New System.Drawing.Point(20, 84)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(235, 20)
        Me.txtResult.TabIndex = 54
        '
        'cmdResult
        '
        Me.cmdResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResult.Image = CType(resources.GetObject("cmdResult.Image"), System.Drawing.Image)
        Me.cmdResult.Location = New System.Drawing.Point(267, 82)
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
        Me.Label3.Location = New System.Drawing.Point(17, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Result Area:"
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
        Me.cmdInputNetwork.Image = CType(resources.GetObject("cmdInputNetwork.Image"), System.Drawing.Image)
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
        Me.Label2.Text = "Input Network:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.helpBrowser)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(307, 299)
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
        Me.helpBrowser.Size = New System.Drawing.Size(301, 293)
        Me.helpBrowser.TabIndex = 29
        Me.helpBrowser.TabStop = False
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFinish.Enabled = False
        Me.cmdFinish.Location = New System.Drawing.Point(6, 458)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(184, 22)
        Me.cmdFinish.TabIndex = 0
        Me.cmdFinish.Text = "&Run"
        Me.cmdFinish.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.AutoSize = True
        Me.cmdClose.Location = New System.Drawing.Point(196, 457)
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
        Me.labMessage.Location = New System.Drawing.Point(12, 433)
        Me.labMessage.Name = "labMessage"
        Me.labMessage.Size = New System.Drawing.Size(50, 13)
        Me.labMessage.TabIndex = 21
        Me.labMessage.Text = "Message"
        '
        'txtOutSinks
        '
        Me.txtOutSinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutSinks.Enabled = False
        Me.txtOutSinks.Location = New System.Drawing.Point(20, 130)
        Me.txtOutSinks.Name = "txtOutSinks"
        Me.txtOutSinks.Size = New System.Drawing.Size(235, 20)
        Me.txtOutSinks.TabIndex = 60
        '
        'cmdResultSinks
        '
        Me.cmdResultSinks.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResultSinks.Image = CType(resources.GetObject("cmdResultSinks.Image"), System.Drawing.Image)
        Me.cmdResultSinks.Location = New System.Drawing.Point(267, 128)
        Me.cmdResultSinks.MaximumSize = New System.Drawing.Size(23, 23)
        Me.cmdResultSinks.MinimumSize = New System.Drawing.Size(23, 23)
        Me.cmdResultSinks.Name = "cmdResultSinks"
        Me.cmdResultSinks.Size = New System.Drawing.Size(23, 23)
        Me.cmdResultSinks.TabIndex = 59
        Me.cmdResultSinks.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Outlets (Optional):"
        '
        'DelineateWatershedWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(320, 482)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdFinish)
        Me.Controls.Add(Me.tabWiz)
        Me.Controls.Add(Me.labMessage)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "DelineateWatershedWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Delineate Watershed Wizard"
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
    Friend WithEvents cmdInputNetwork As System.Windows.Forms.Button
    Friend WithEvents txtInputNetwork As System.Windows.Forms.TextBox
    Friend WithEvents labMessage As System.Windows.Forms.Label
    Friend WithEvents cmdResult As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectBarrier As System.Windows.Forms.Button
    Friend WithEvents cmbBarrier As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtOutSinks As System.Windows.Forms.TextBox
    Friend WithEvents cmdResultSinks As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
