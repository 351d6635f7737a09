Namespace DataAccess
''' <summary>
''' Stand-in for the engine's hidden-string table. The table is not part of the project, so every
''' entry reads as its own key ("5274" for 5274); both ends of an exchange that use the same key
''' still agree.
''' </summary>
Friend Module StringDecoder

    Friend Function Decode(ByVal id As Integer) As String
        Return id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Function GetString(ByVal id As Integer) As String
        Return Decode(id)
    End Function

    Friend Function hy(ByVal id As Integer) As String
        Return Decode(id)
    End Function

End Module
End Namespace
