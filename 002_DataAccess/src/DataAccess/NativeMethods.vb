Namespace DataAccess
''' <summary>
''' Win32 entry points. Window handles are passed as Integer.
''' </summary>
Module NativeMethods
    Private Declare Function GetDesktopWindow Lib "user32.dll" () As Integer
    Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef rectangle As Rect) As Integer

    ''' <summary>
    ''' Field order must match Win32 RECT: Left, Top, Right, Bottom.
    ''' </summary>
    Public Structure Rect
        Dim Left, Top, Right, Bottom As Integer

    End Structure

    Public Const DialogFrameStyle As Integer = &H400000

    Public DefaultTimeout As Integer = 2000

    Public CachedValue As Integer

End Module
End Namespace
