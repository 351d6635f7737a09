Namespace DataAccess
''' <summary>
''' The engine's lookup tables: the buffer counts of the integrity check every entry point makes
''' (2 * CountBuffer(5) + CountBuffer(2) + CountBuffer(9) = 10), the source code that unlocks the
''' extension, and the licence message texts.
''' </summary>
Friend Module LookupTables

    ''' <summary>
    ''' Buffer sizes of an intact install: 3, 2 and 2 entries in buffers 5, 2 and 9.
    ''' </summary>
    Friend Function CountBuffer(ByVal index As Integer) As Integer
        Select Case index
            Case 5
                Return 3
            Case 2, 9
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' SHA-256 of the source token, as upper-case hex. Never empty.
    ''' </summary>
    Friend Function EncodeSource(ByVal source As String) As String
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Dim hash As Byte() = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(source, String.Empty)))
            Return BitConverter.ToString(hash).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' The stored source code. This install has none, so no encoded source matches it.
    ''' </summary>
    Friend Function GetSourceCode() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Message text for a licence result code. The texts are hidden strings, so the code itself is
    ''' the text.
    ''' </summary>
    Friend Function GetMessageText(ByVal resultCode As String) As String
        Return resultCode
    End Function

End Module
End Namespace
