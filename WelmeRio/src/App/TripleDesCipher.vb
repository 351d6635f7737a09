Namespace Global.App
    Partial Friend NotInheritable Class TripleDesCipher
        ''' <summary>
        ''' Key bytes for a passphrase: its SHA-1 hash cut or zero-padded to the length asked for.
        ''' </summary>
        Private Function CreateKeyBytes(ByVal passphrase As String, ByVal length As Integer) As Byte()
            Using sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
                Dim hash() As Byte = sha1.ComputeHash(System.Text.Encoding.Unicode.GetBytes(passphrase))
                ReDim Preserve hash(length - 1)
                Return hash
            End Using
        End Function
    End Class
End Namespace
