Option Strict On

' Workers of FieldEditor that the entry points of AlneRix/CYVOVOOutRun.11.vb call.

Namespace DataAccess
Partial Module FieldEditor

    ''' <summary>
    ''' Copies the target with the listed source fields added.
    ''' </summary>
    Public Function ogrCopyFields(ByVal inDs As DatasetHandle, ByVal inSDs As DatasetHandle,
                                  ByVal sOutFName As String, ByVal slFields As List(Of String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
