Namespace Global.App
    ''' <summary>
    ''' Stand-in for the program's hidden string table: the strings are not decoded, so Lookup returns
    ''' the key itself as text (Lookup(5274) = "5274"). Both ends of an exchange that use the same key
    ''' still agree.
    ''' </summary>
    Friend Module StringTable
        Friend Function Lookup(ByVal id As Integer) As String
            Return id.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Module
End Namespace
