Namespace DataAccess
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShapeOptionsForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip As System.Windows.Forms.ToolTip
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labCurrent As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkCloseMain As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseMemory As System.Windows.Forms.CheckBox
    Friend WithEvents chkProgress As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmdValidate As System.Windows.Forms.Button
    Friend WithEvents chkDebugMode As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.labCurrent = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmdValidate = New System.Windows.Forms.Button()
        Me.chkDebugMode = New System.Windows.Forms.CheckBox()
        Me.chkProgress = New System.Windows.Forms.CheckBox()
        Me.chkUseMemory = New System.Windows.Forms.CheckBox()
        Me.chkCloseMain = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.labCurrent)
        Me.Frame1.Controls.Add(Me.txtResult)
        Me.Frame1.Controls.Add(Me.cmdResultShape)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.TextBox1)
        Me.Frame1.Controls.Add(Me.cmdValidate)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.TextBox2)
        Me.Frame1.Controls.Add(Me.Button1)
        Me.Frame1.Location = New System.Drawing.Point(12, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(400, 124)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Settings"
        '
        'labCurrent
        '
        Me.labCurrent.AutoSize = True
        Me.labCurrent.Location = New System.Drawing.Point(10, 22)
        Me.labCurrent.Name = "labCurrent"
        Me.labCurrent.Text = "Temp folder"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(150, 19)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(202, 20)
        Me.txtResult.TabIndex = 0
        '
        'cmdResultShape
        '
        Me.cmdResultShape.Location = New System.Drawing.Point(358, 17)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.Size = New System.Drawing.Size(32, 23)
        Me.cmdResultShape.TabIndex = 1
        Me.cmdResultShape.Text = "..."
        Me.ToolTip.SetToolTip(Me.cmdResultShape, "Choose the temp folder")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Densification tolerance"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(150, 51)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(80, 20)
        Me.TextBox1.TabIndex = 2
        '
        'cmdValidate
        '
        Me.cmdValidate.Location = New System.Drawing.Point(236, 49)
        Me.cmdValidate.Name = "cmdValidate"
        Me.cmdValidate.Size = New System.Drawing.Size(75, 23)
        Me.cmdValidate.TabIndex = 3
        Me.cmdValidate.Text = "Validate"
        Me.ToolTip.SetToolTip(Me.cmdValidate, "The tolerance is a number from 1 to 10")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Program folder"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(150, 83)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(162, 20)
        Me.TextBox2.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(318, 81)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Check..."
        Me.ToolTip.SetToolTip(Me.Button1, "Check the environment and the install path the add-ins read")
        '
        'chkProgress
        '
        Me.chkProgress.AutoSize = True
        Me.chkProgress.Location = New System.Drawing.Point(22, 142)
        Me.chkProgress.Name = "chkProgress"
        Me.chkProgress.TabIndex = 1
        Me.chkProgress.Text = "Show the progress dialog"
        '
        'chkUseMemory
        '
        Me.chkUseMemory.AutoSize = True
        Me.chkUseMemory.Location = New System.Drawing.Point(22, 166)
        Me.chkUseMemory.Name = "chkUseMemory"
        Me.chkUseMemory.TabIndex = 2
        Me.chkUseMemory.Text = "Use memory for temporary data"
        '
        'chkCloseMain
        '
        Me.chkCloseMain.AutoSize = True
        Me.chkCloseMain.Location = New System.Drawing.Point(22, 190)
        Me.chkCloseMain.Name = "chkCloseMain"
        Me.chkCloseMain.TabIndex = 3
        Me.chkCloseMain.Text = "Close the main window after a run"
        '
        'chkDebugMode
        '
        Me.chkDebugMode.AutoSize = True
        Me.chkDebugMode.Location = New System.Drawing.Point(22, 214)
        Me.chkDebugMode.Name = "chkDebugMode"
        Me.chkDebugMode.TabIndex = 4
        Me.chkDebugMode.Text = "Run in debug mode"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(256, 246)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(337, 246)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'ShapeOptionsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 282)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.chkProgress)
        Me.Controls.Add(Me.chkUseMemory)
        Me.Controls.Add(Me.chkCloseMain)
        Me.Controls.Add(Me.chkDebugMode)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShapeOptionsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
