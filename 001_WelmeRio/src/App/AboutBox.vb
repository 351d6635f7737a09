Imports WelmeRio
Namespace Global.App
''' <summary>
''' Controls and Dispose are declared in the designer-generated partial class.
''' </summary>
Friend Class AboutBox
	Inherits System.Windows.Forms.Form
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

End Class
End Namespace
