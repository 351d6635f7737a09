Option Strict On

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ''' <summary>
    ''' Drops duplicate geometries of the source, or those duplicating pReferenceDS (may be Nothing).
    ''' </summary>
    Public Function ABRemoveDuplicatesPolygonFeatures(ByVal pSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                      ByVal sAlgOption As String, ByVal pReferenceDS As DatasetHandle) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
