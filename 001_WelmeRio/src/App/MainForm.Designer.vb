Imports WelmeRio
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnSettings As Button
    Friend WithEvents DataGridViewImageColumn1 As DataGridViewImageColumn
    Friend WithEvents btnLog As Button
    Friend WithEvents helpBrowser As WebBrowser
    Public WithEvents picLogo As PictureBox
    Friend WithEvents pnlWizards As Panel
    Friend WithEvents bndPoints As Button
    Friend WithEvents bndConvert As Button
    Friend WithEvents bndPolygons As Button
    Friend WithEvents bndPolylines As Button
    Friend WithEvents dgvWizards As DataGridView
    Friend WithEvents grpGo As GroupBox
    Friend WithEvents btnGo As Button
    Friend WithEvents grpHelp As GroupBox
    Friend WithEvents pnlHelp As Panel
    Friend WithEvents bndAllocation As Button
    Friend WithEvents bndGeoproc As Button
    Friend WithEvents wizName As DataGridViewTextBoxColumn
    Friend WithEvents wizRun As DataGridViewImageColumn
    Friend WithEvents btnExpand As Button
    Friend WithEvents btnAbout As Button
    Friend WithEvents bndSampling As Button
    Friend WithEvents bndFields As Button
    Friend WithEvents bndLinRef As Button
    Friend WithEvents bndBasic As Button
    Friend WithEvents bndMisc As Button
    Friend WithEvents bndInout As Button
    Friend WithEvents btnRegister1 As Button
    Friend WithEvents btnRequest1 As Button
    Friend WithEvents bndNetwork As Button
End Class
End Namespace
