Option Strict On

' Workers of GeoprocessingTools2 that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools2

    ''' <summary>
    ''' Copies polygon attributes onto the lines crossing them, by the update rules and transfer fields.
    ''' </summary>
    Public Function TransferAttributesPolygonsToPolylines(ByVal oTargetDS As DatasetHandle,
                                                          ByVal oSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                          ByVal dicUpdateRules As Dictionary(Of String, String),
                                                          ByVal sTransferFields As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
