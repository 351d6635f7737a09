' Constructing the form only runs its InitializeComponent setup.
Imports WelmeRio
Namespace Global.App
Partial Friend Class PreviewForm

    ''' <summary>
    ''' Debuggers step over this constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
