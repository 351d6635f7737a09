Imports WelmeRio
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShapeOptionsForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public HelpToolTip As System.Windows.Forms.ToolTip
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labCurrent As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkProgress As System.Windows.Forms.CheckBox
    Friend WithEvents cmdValidate As System.Windows.Forms.Button
    Friend WithEvents chkMainDialog As System.Windows.Forms.CheckBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDensTol As System.Windows.Forms.TextBox
    Friend WithEvents chkDebugMode As CheckBox
End Class
End Namespace
