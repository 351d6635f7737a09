Namespace AlneRix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRun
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
        Me.pBar = New System.Windows.Forms.ProgressBar()
        Me.labProgress = New System.Windows.Forms.Label()
        Me.labDesctiption = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pBar
        '
        Me.pBar.Location = New System.Drawing.Point(12, 112)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(272, 23)
        Me.pBar.TabIndex = 2
        '
        'labProgress
        '
        Me.labProgress.Location = New System.Drawing.Point(12, 90)
        Me.labProgress.Name = "labProgress"
        Me.labProgress.Size = New System.Drawing.Size(272, 13)
        Me.labProgress.TabIndex = 3
        Me.labProgress.Text = "0 / 0"
        Me.labProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labDesctiption
        '
        Me.labDesctiption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDesctiption.Location = New System.Drawing.Point(12, 60)
        Me.labDesctiption.Name = "labDesctiption"
        Me.labDesctiption.Size = New System.Drawing.Size(272, 20)
        Me.labDesctiption.TabIndex = 4
        Me.labDesctiption.Text = "Processing Description"
        Me.labDesctiption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(115, 150)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmRun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 186)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.labDesctiption)
        Me.Controls.Add(Me.labProgress)
        Me.Controls.Add(Me.pBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(306, 222)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(306, 222)
        Me.Name = "frmRun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Run"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    Friend WithEvents labProgress As System.Windows.Forms.Label
    Friend WithEvents labDesctiption As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
