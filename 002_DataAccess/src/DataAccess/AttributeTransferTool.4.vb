Option Strict On

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Copies the listed fields of source lines within dSearchDistance onto the target lines.
    ''' </summary>
    Public Function TransferPolylineAttributes(ByVal oTargetDS As DatasetHandle, ByVal oSourceDS As DatasetHandle,
                                               ByVal sOutFName As String, ByVal dSearchDistance As Single,
                                               ByVal sTransferFields As String, ByVal sProcName As String,
                                               ByVal sModuleName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
