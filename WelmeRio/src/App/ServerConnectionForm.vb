' Gives the form a native user32 call for focusing a window.
Imports WelmeRio
Namespace Global.App
Partial Friend Class ServerConnectionForm

    ''' <summary>
    ''' A nonzero result means Windows accepted the foreground change.
    ''' </summary>
    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

End Class
End Namespace
