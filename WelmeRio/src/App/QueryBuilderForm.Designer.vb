Imports WelmeRio
Imports System.Web.UI

Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryBuilderForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public HintTip As System.Windows.Forms.ToolTip
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Public WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents lstValues As System.Windows.Forms.ListBox
    Friend WithEvents txtExpression As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents labSQLStart As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents cmdNE As System.Windows.Forms.Button
    Friend WithEvents cmdAND As System.Windows.Forms.Button
    Friend WithEvents cmdOR As System.Windows.Forms.Button
    Friend WithEvents cmdNOT As System.Windows.Forms.Button
    Friend WithEvents cmdG As System.Windows.Forms.Button
    Friend WithEvents cmdL As System.Windows.Forms.Button
    Friend WithEvents cmdGE As System.Windows.Forms.Button
    Friend WithEvents cmdLE As System.Windows.Forms.Button
    Friend WithEvents cmdE As System.Windows.Forms.Button
    Friend WithEvents cmdUnique As System.Windows.Forms.Button
    Public WithEvents cmdValidate As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents labResult As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdStats As System.Windows.Forms.Button
    Friend WithEvents cmdLike As System.Windows.Forms.Button
    Friend WithEvents cmdNULL As System.Windows.Forms.Button
    Friend WithEvents cmdIS As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HintTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstFields = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lstValues = New System.Windows.Forms.ListBox()
        Me.cmdUnique = New System.Windows.Forms.Button()
        Me.cmdStats = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.cmdE = New System.Windows.Forms.Button()
        Me.cmdNE = New System.Windows.Forms.Button()
        Me.cmdG = New System.Windows.Forms.Button()
        Me.cmdGE = New System.Windows.Forms.Button()
        Me.cmdL = New System.Windows.Forms.Button()
        Me.cmdLE = New System.Windows.Forms.Button()
        Me.cmdLike = New System.Windows.Forms.Button()
        Me.cmdAND = New System.Windows.Forms.Button()
        Me.cmdOR = New System.Windows.Forms.Button()
        Me.cmdNOT = New System.Windows.Forms.Button()
        Me.cmdIS = New System.Windows.Forms.Button()
        Me.cmdNULL = New System.Windows.Forms.Button()
        Me.labSQLStart = New System.Windows.Forms.Label()
        Me.txtExpression = New System.Windows.Forms.TextBox()
        Me.labResult = New System.Windows.Forms.Label()
        Me.cmdValidate = New System.Windows.Forms.Button()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.Location = New System.Drawing.Point(8, 8)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(48, 48)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLogo.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Fields (double-click to add)"
        '
        'lstFields
        '
        Me.lstFields.Location = New System.Drawing.Point(64, 26)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(200, 148)
        Me.lstFields.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(280, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Values (double-click to add)"
        '
        'lstValues
        '
        Me.lstValues.Location = New System.Drawing.Point(280, 26)
        Me.lstValues.Name = "lstValues"
        Me.lstValues.Size = New System.Drawing.Size(200, 148)
        Me.lstValues.TabIndex = 1
        '
        'cmdUnique
        '
        Me.cmdUnique.Location = New System.Drawing.Point(488, 26)
        Me.cmdUnique.Name = "cmdUnique"
        Me.cmdUnique.Size = New System.Drawing.Size(64, 24)
        Me.cmdUnique.Text = "Unique"
        Me.HintTip.SetToolTip(Me.cmdUnique, "List the unique values of the selected field")
        '
        'cmdStats
        '
        Me.cmdStats.Location = New System.Drawing.Point(488, 56)
        Me.cmdStats.Name = "cmdStats"
        Me.cmdStats.Size = New System.Drawing.Size(64, 24)
        Me.cmdStats.Text = "Stats"
        Me.HintTip.SetToolTip(Me.cmdStats, "Minimum and maximum of the selected field")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(280, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Min"
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(310, 181)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(80, 20)
        Me.txtMin.ReadOnly = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(400, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Max"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(430, 181)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(80, 20)
        Me.txtMax.ReadOnly = True
        '
        'cmdE
        '
        Me.cmdE.Location = New System.Drawing.Point(64, 212)
        Me.cmdE.Name = "cmdE"
        Me.cmdE.Size = New System.Drawing.Size(38, 24)
        Me.cmdE.Text = "="
        '
        'cmdNE
        '
        Me.cmdNE.Location = New System.Drawing.Point(104, 212)
        Me.cmdNE.Name = "cmdNE"
        Me.cmdNE.Size = New System.Drawing.Size(38, 24)
        Me.cmdNE.Text = "<>"
        '
        'cmdG
        '
        Me.cmdG.Location = New System.Drawing.Point(144, 212)
        Me.cmdG.Name = "cmdG"
        Me.cmdG.Size = New System.Drawing.Size(38, 24)
        Me.cmdG.Text = ">"
        '
        'cmdGE
        '
        Me.cmdGE.Location = New System.Drawing.Point(184, 212)
        Me.cmdGE.Name = "cmdGE"
        Me.cmdGE.Size = New System.Drawing.Size(38, 24)
        Me.cmdGE.Text = ">="
        '
        'cmdL
        '
        Me.cmdL.Location = New System.Drawing.Point(224, 212)
        Me.cmdL.Name = "cmdL"
        Me.cmdL.Size = New System.Drawing.Size(38, 24)
        Me.cmdL.Text = "<"
        '
        'cmdLE
        '
        Me.cmdLE.Location = New System.Drawing.Point(264, 212)
        Me.cmdLE.Name = "cmdLE"
        Me.cmdLE.Size = New System.Drawing.Size(38, 24)
        Me.cmdLE.Text = "<="
        '
        'cmdLike
        '
        Me.cmdLike.Location = New System.Drawing.Point(304, 212)
        Me.cmdLike.Name = "cmdLike"
        Me.cmdLike.Size = New System.Drawing.Size(38, 24)
        Me.cmdLike.Text = "LIKE"
        '
        'cmdAND
        '
        Me.cmdAND.Location = New System.Drawing.Point(344, 212)
        Me.cmdAND.Name = "cmdAND"
        Me.cmdAND.Size = New System.Drawing.Size(38, 24)
        Me.cmdAND.Text = "AND"
        '
        'cmdOR
        '
        Me.cmdOR.Location = New System.Drawing.Point(384, 212)
        Me.cmdOR.Name = "cmdOR"
        Me.cmdOR.Size = New System.Drawing.Size(38, 24)
        Me.cmdOR.Text = "OR"
        '
        'cmdNOT
        '
        Me.cmdNOT.Location = New System.Drawing.Point(424, 212)
        Me.cmdNOT.Name = "cmdNOT"
        Me.cmdNOT.Size = New System.Drawing.Size(38, 24)
        Me.cmdNOT.Text = "NOT"
        '
        'cmdIS
        '
        Me.cmdIS.Location = New System.Drawing.Point(464, 212)
        Me.cmdIS.Name = "cmdIS"
        Me.cmdIS.Size = New System.Drawing.Size(38, 24)
        Me.cmdIS.Text = "IS"
        '
        'cmdNULL
        '
        Me.cmdNULL.Location = New System.Drawing.Point(504, 212)
        Me.cmdNULL.Name = "cmdNULL"
        Me.cmdNULL.Size = New System.Drawing.Size(38, 24)
        Me.cmdNULL.Text = "NULL"
        '
        'labSQLStart
        '
        Me.labSQLStart.AutoSize = True
        Me.labSQLStart.Location = New System.Drawing.Point(8, 246)
        Me.labSQLStart.Name = "labSQLStart"
        '
        'txtExpression
        '
        Me.txtExpression.Location = New System.Drawing.Point(8, 264)
        Me.txtExpression.Name = "txtExpression"
        Me.txtExpression.Size = New System.Drawing.Size(544, 100)
        Me.txtExpression.Multiline = True
        Me.txtExpression.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExpression.TabIndex = 2
        '
        'labResult
        '
        Me.labResult.Location = New System.Drawing.Point(8, 370)
        Me.labResult.Name = "labResult"
        Me.labResult.Size = New System.Drawing.Size(544, 28)
        '
        'cmdValidate
        '
        Me.cmdValidate.Location = New System.Drawing.Point(8, 404)
        Me.cmdValidate.Name = "cmdValidate"
        Me.cmdValidate.Size = New System.Drawing.Size(75, 24)
        Me.cmdValidate.Text = "Validate"
        Me.HintTip.SetToolTip(Me.cmdValidate, "Count the features the expression selects")
        '
        'cmdRun
        '
        Me.cmdRun.Location = New System.Drawing.Point(396, 404)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(75, 24)
        Me.cmdRun.Text = "OK"
        Me.HintTip.SetToolTip(Me.cmdRun, "Use the expression")
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(477, 404)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 24)
        Me.cmdClose.Text = "Cancel"
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'QueryBuilderForm
        '
        Me.AcceptButton = Me.cmdRun
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(560, 436)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QueryBuilderForm"
        Me.ShowInTaskbar = False
        Me.Text = "Query builder"
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstFields)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstValues)
        Me.Controls.Add(Me.cmdUnique)
        Me.Controls.Add(Me.cmdStats)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.cmdE)
        Me.Controls.Add(Me.cmdNE)
        Me.Controls.Add(Me.cmdG)
        Me.Controls.Add(Me.cmdGE)
        Me.Controls.Add(Me.cmdL)
        Me.Controls.Add(Me.cmdLE)
        Me.Controls.Add(Me.cmdLike)
        Me.Controls.Add(Me.cmdAND)
        Me.Controls.Add(Me.cmdOR)
        Me.Controls.Add(Me.cmdNOT)
        Me.Controls.Add(Me.cmdIS)
        Me.Controls.Add(Me.cmdNULL)
        Me.Controls.Add(Me.labSQLStart)
        Me.Controls.Add(Me.txtExpression)
        Me.Controls.Add(Me.labResult)
        Me.Controls.Add(Me.cmdValidate)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.cmdClose)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
