Option Strict On

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.16.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Splits multipart features into single parts; the entry passes False and "".
    ''' </summary>
    Public Function ExplodeMultipart(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                     ByVal sOutFormat As String, ByVal bOption As Boolean, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
