Namespace Global.App
    ''' <summary>
    ''' Stand-in for the hidden string lookup by name (FlipPolylineZWizard:
    ''' StringLoader.GetString("msgSaveFileError")): the strings are not decoded, so GetString returns
    ''' the key itself, as StringTable.Lookup does.
    ''' </summary>
    Friend Module StringLoader
        Friend Function GetString(ByVal key As String) As String
            Return key
        End Function
    End Module
End Namespace
