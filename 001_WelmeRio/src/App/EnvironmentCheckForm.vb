Imports WelmeRio
Namespace Global.App
Partial Class EnvironmentCheckForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Controls exist only after InitializeComponent, so handlers are attached afterwards.
        AddHandler Load, AddressOf EnvironmentCheckForm_Load
        AddHandler cmdClose.Click, AddressOf cmdClose_Click
        AddHandler cmdUser.Click, AddressOf cmdUser_Click
        AddHandler cmdCurLoc.Click, AddressOf cmdCurLoc_Click
        AddHandler cmdMachine.Click, AddressOf cmdMachine_Click
    End Sub

End Class
End Namespace
