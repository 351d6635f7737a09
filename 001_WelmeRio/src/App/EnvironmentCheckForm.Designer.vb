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
End Class
End Namespace
