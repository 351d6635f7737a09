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

    ''' <summary>
    ''' The line break that ends a message.
    ''' </summary>
    Function GetNewLine() As String
        Return Environment.NewLine
    End Function

    ''' <summary>
    ''' GDAL's last error text as a suffix for a failure message (": text"), or "" when GDAL
    ''' reported none.
    ''' </summary>
    Function GetLastErrorMessage() As String
        Dim sText As String = OSGeo.GDAL.Gdal.GetLastErrorMsg()
        Return If(String.IsNullOrEmpty(sText), String.Empty, ": " & sText)
    End Function

    ''' <summary>
    ''' Top-left position for the progress window: a third into the primary screen's working area.
    ''' hwnd is not used; the screen is read through Windows Forms.
    ''' </summary>
    Sub GetProgressWindowPosition(ByVal hwnd As Integer, ByRef x As Integer, ByRef y As Integer)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        x = area.Left + area.Width \ 3
        y = area.Top + area.Height \ 3
    End Sub

    ''' <summary>
    ''' ARGB value of a named colour ("Red", "DarkGreen"; "Grey" as "Gray"); an unknown name gives 0.
    ''' </summary>
    Function ColorFromName(ByVal name As String) As Integer
        Return Color.FromName(If(String.Equals(name, "Grey", StringComparison.OrdinalIgnoreCase), "Gray", name)).ToArgb()
    End Function

    ''' <summary>
    ''' KML colour text aabbggrr for an ARGB colour with a transparency in percent (0 = opaque).
    ''' </summary>
    Function ToKmlColor(ByVal argb As Integer, ByVal transparency As Integer) As String
        Dim c As Color = Color.FromArgb(argb)
        Dim alpha As Integer = CInt(Math.Round(255 * (100 - Math.Max(0, Math.Min(100, transparency))) / 100.0))
        Return String.Format("{0:x2}{1:x2}{2:x2}{3:x2}", alpha, c.B, c.G, c.R)
    End Function

    ''' <summary>
    ''' Envelope from "MinX sep MinY sep MaxX sep MaxY" (invariant numbers); Nothing when the text
    ''' does not hold four numbers.
    ''' </summary>
    Function ParseEnvelope(ByVal text As String, ByVal separator As String) As Envelope
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(separator) Then Return Nothing
        Dim parts As String() = text.Split(New String() {separator}, StringSplitOptions.None)
        If parts.Length <> 4 Then Return Nothing
        Dim v(3) As Double
        For i As Integer = 0 To 3
            If Not Double.TryParse(parts(i).Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i)) Then Return Nothing
        Next
        Return New Envelope(v(0), v(2), v(1), v(3))
    End Function

End Module
End Namespace
