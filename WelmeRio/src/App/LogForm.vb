' Constructing the form only runs its InitializeComponent setup.
Imports WelmeRio
Imports System.Windows.Forms

Namespace Global.App
Partial Friend Class LogForm

    ''' <summary>
    ''' Debuggers step over this constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
