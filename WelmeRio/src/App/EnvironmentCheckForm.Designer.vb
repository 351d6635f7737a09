Imports WelmeRio
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnvironmentCheckForm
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

    Public HelpToolTip As System.Windows.Forms.ToolTip
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents labAGPro2 As System.Windows.Forms.Label
    Friend WithEvents labWin As System.Windows.Forms.Label
    Friend WithEvents labGdalNet As System.Windows.Forms.Label
    Friend WithEvents labGdalPlugins As System.Windows.Forms.Label
    Friend WithEvents labRun As System.Windows.Forms.Label
    Friend WithEvents labRunFrom As System.Windows.Forms.Label
    Friend WithEvents labAGDesktop As System.Windows.Forms.Label
    Friend WithEvents labCore As System.Windows.Forms.Label
    Friend WithEvents labUser As System.Windows.Forms.Label
    Friend WithEvents labMachine As System.Windows.Forms.Label
    Public WithEvents cmdUser As System.Windows.Forms.Button
    Public WithEvents cmdCurLoc As System.Windows.Forms.Button
    Public WithEvents cmdMachine As System.Windows.Forms.Button
    Friend WithEvents groupRes As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDummy As System.Windows.Forms.Button
    Friend WithEvents labGdal As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtDriverPath As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDataPath As System.Windows.Forms.TextBox
    Friend WithEvents labFileGDBAPI As System.Windows.Forms.Label
    Friend WithEvents labDriverShape As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents labVCP As System.Windows.Forms.Label
    Friend WithEvents labNet As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents labOpenFileGDB As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents labAGPro3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.labWin = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.labNet = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.labVCP = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.labAGDesktop = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.labAGPro2 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.labAGPro3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.labCore = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.labGdal = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.labGdalNet = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.labGdalPlugins = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.labFileGDBAPI = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.labOpenFileGDB = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.labDriverShape = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.labRunFrom = New System.Windows.Forms.Label()
        Me.labRun = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDriverPath = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtDataPath = New System.Windows.Forms.TextBox()
        Me.groupRes = New System.Windows.Forms.GroupBox()
        Me.labUser = New System.Windows.Forms.Label()
        Me.labMachine = New System.Windows.Forms.Label()
        Me.cmdUser = New System.Windows.Forms.Button()
        Me.cmdCurLoc = New System.Windows.Forms.Button()
        Me.cmdMachine = New System.Windows.Forms.Button()
        Me.cmdDummy = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.groupRes.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.TabPages.Add(Me.TabPage1)
        Me.TabControl1.TabPages.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(544, 370)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.labWin)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.labNet)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.labVCP)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.labAGDesktop)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.labAGPro2)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.labAGPro3)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.labCore)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.labGdal)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.labGdalNet)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.labGdalPlugins)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.labFileGDBAPI)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.labOpenFileGDB)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.labDriverShape)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.labRunFrom)
        Me.TabPage1.Controls.Add(Me.labRun)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(536, 344)
        Me.TabPage1.Text = "Checks"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Operating system:"
        '
        'labWin
        '
        Me.labWin.AutoSize = True
        Me.labWin.Location = New System.Drawing.Point(170, 10)
        Me.labWin.Name = "labWin"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Runtime:"
        '
        'labNet
        '
        Me.labNet.AutoSize = True
        Me.labNet.Location = New System.Drawing.Point(170, 32)
        Me.labNet.Name = "labNet"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Visual C++ runtime:"
        '
        'labVCP
        '
        Me.labVCP.AutoSize = True
        Me.labVCP.Location = New System.Drawing.Point(170, 54)
        Me.labVCP.Name = "labVCP"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "ArcGIS Desktop:"
        '
        'labAGDesktop
        '
        Me.labAGDesktop.AutoSize = True
        Me.labAGDesktop.Location = New System.Drawing.Point(170, 76)
        Me.labAGDesktop.Name = "labAGDesktop"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "ArcGIS Pro 2:"
        '
        'labAGPro2
        '
        Me.labAGPro2.AutoSize = True
        Me.labAGPro2.Location = New System.Drawing.Point(170, 98)
        Me.labAGPro2.Name = "labAGPro2"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "ArcGIS Pro 3:"
        '
        'labAGPro3
        '
        Me.labAGPro3.AutoSize = True
        Me.labAGPro3.Location = New System.Drawing.Point(170, 120)
        Me.labAGPro3.Name = "labAGPro3"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 142)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Engine:"
        '
        'labCore
        '
        Me.labCore.AutoSize = True
        Me.labCore.Location = New System.Drawing.Point(170, 142)
        Me.labCore.Name = "labCore"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 164)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "GDAL:"
        '
        'labGdal
        '
        Me.labGdal.AutoSize = True
        Me.labGdal.Location = New System.Drawing.Point(170, 164)
        Me.labGdal.Name = "labGdal"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 186)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "GDAL .NET binding:"
        '
        'labGdalNet
        '
        Me.labGdalNet.AutoSize = True
        Me.labGdalNet.Location = New System.Drawing.Point(170, 186)
        Me.labGdalNet.Name = "labGdalNet"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "GDAL vector drivers:"
        '
        'labGdalPlugins
        '
        Me.labGdalPlugins.AutoSize = True
        Me.labGdalPlugins.Location = New System.Drawing.Point(170, 208)
        Me.labGdalPlugins.Name = "labGdalPlugins"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 230)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "FileGDB driver:"
        '
        'labFileGDBAPI
        '
        Me.labFileGDBAPI.AutoSize = True
        Me.labFileGDBAPI.Location = New System.Drawing.Point(170, 230)
        Me.labFileGDBAPI.Name = "labFileGDBAPI"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 252)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "OpenFileGDB driver:"
        '
        'labOpenFileGDB
        '
        Me.labOpenFileGDB.AutoSize = True
        Me.labOpenFileGDB.Location = New System.Drawing.Point(170, 252)
        Me.labOpenFileGDB.Name = "labOpenFileGDB"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 274)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Shapefile driver:"
        '
        'labDriverShape
        '
        Me.labDriverShape.AutoSize = True
        Me.labDriverShape.Location = New System.Drawing.Point(170, 274)
        Me.labDriverShape.Name = "labDriverShape"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 296)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Program folder:"
        '
        'labRunFrom
        '
        Me.labRunFrom.AutoSize = True
        Me.labRunFrom.Location = New System.Drawing.Point(170, 296)
        Me.labRunFrom.Name = "labRunFrom"
        '
        'labRun
        '
        Me.labRun.AutoSize = True
        Me.labRun.Location = New System.Drawing.Point(170, 318)
        Me.labRun.Name = "labRun"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(536, 344)
        Me.TabPage2.Text = "Paths"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(522, 150)
        Me.GroupBox1.Text = "PATH"
        Me.GroupBox1.TabStop = False
        '
        'txtPath
        '
        Me.txtPath.Multiline = True
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(510, 126)
        Me.txtPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(6, 18)
        Me.txtPath.ReadOnly = True
        Me.txtPath.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPath.WordWrap = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDriverPath)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 162)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(522, 84)
        Me.GroupBox2.Text = "GDAL driver path (GDAL_DRIVER_PATH)"
        Me.GroupBox2.TabStop = False
        '
        'txtDriverPath
        '
        Me.txtDriverPath.Multiline = True
        Me.txtDriverPath.Name = "txtDriverPath"
        Me.txtDriverPath.Size = New System.Drawing.Size(510, 60)
        Me.txtDriverPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDriverPath.Location = New System.Drawing.Point(6, 18)
        Me.txtDriverPath.ReadOnly = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtDataPath)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 252)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(522, 84)
        Me.GroupBox3.Text = "GDAL data (GDAL_DATA)"
        Me.GroupBox3.TabStop = False
        '
        'txtDataPath
        '
        Me.txtDataPath.Multiline = True
        Me.txtDataPath.Name = "txtDataPath"
        Me.txtDataPath.Size = New System.Drawing.Size(510, 60)
        Me.txtDataPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDataPath.Location = New System.Drawing.Point(6, 18)
        Me.txtDataPath.ReadOnly = True
        '
        'groupRes
        '
        Me.groupRes.Controls.Add(Me.labUser)
        Me.groupRes.Controls.Add(Me.labMachine)
        Me.groupRes.Controls.Add(Me.cmdUser)
        Me.groupRes.Controls.Add(Me.cmdCurLoc)
        Me.groupRes.Controls.Add(Me.cmdMachine)
        Me.groupRes.Location = New System.Drawing.Point(8, 384)
        Me.groupRes.Name = "groupRes"
        Me.groupRes.Size = New System.Drawing.Size(544, 96)
        Me.groupRes.Text = "Install path the add-ins read (SOFTWARE\MiviLin\VelriVan, InstallPath)"
        Me.groupRes.TabStop = False
        '
        'labUser
        '
        Me.labUser.AutoSize = True
        Me.labUser.Location = New System.Drawing.Point(10, 22)
        Me.labUser.Name = "labUser"
        '
        'labMachine
        '
        Me.labMachine.AutoSize = True
        Me.labMachine.Location = New System.Drawing.Point(10, 44)
        Me.labMachine.Name = "labMachine"
        '
        'cmdUser
        '
        Me.cmdUser.Location = New System.Drawing.Point(10, 64)
        Me.cmdUser.Name = "cmdUser"
        Me.cmdUser.Size = New System.Drawing.Size(150, 24)
        Me.cmdUser.Text = "This user: here"
        Me.HelpToolTip.SetToolTip(Me.cmdUser, "Write the program folder for this user (HKCU)")
        '
        'cmdCurLoc
        '
        Me.cmdCurLoc.Location = New System.Drawing.Point(170, 64)
        Me.cmdCurLoc.Name = "cmdCurLoc"
        Me.cmdCurLoc.Size = New System.Drawing.Size(200, 24)
        Me.cmdCurLoc.Text = "Where the add-ins look: here"
        Me.HelpToolTip.SetToolTip(Me.cmdCurLoc, "Write the program folder where the add-ins read it (HKLM when that key exists, else HKCU)")
        '
        'cmdMachine
        '
        Me.cmdMachine.Location = New System.Drawing.Point(380, 64)
        Me.cmdMachine.Name = "cmdMachine"
        Me.cmdMachine.Size = New System.Drawing.Size(150, 24)
        Me.cmdMachine.Text = "All users: here"
        Me.HelpToolTip.SetToolTip(Me.cmdMachine, "Write the program folder for all users (HKLM)")
        '
        'cmdDummy
        '
        Me.cmdDummy.Location = New System.Drawing.Point(0, 0)
        Me.cmdDummy.Name = "cmdDummy"
        Me.cmdDummy.Size = New System.Drawing.Size(0, 0)
        Me.cmdDummy.TabStop = False
        Me.cmdDummy.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(477, 488)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 24)
        Me.cmdClose.Text = "Close"
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'EnvironmentCheckForm
        '
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(560, 520)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EnvironmentCheckForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Environment check"
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.groupRes)
        Me.Controls.Add(Me.cmdDummy)
        Me.Controls.Add(Me.cmdClose)
        Me.groupRes.ResumeLayout(False)
        Me.groupRes.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
