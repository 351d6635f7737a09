Option Strict On

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ''' <summary>
    ''' Drops duplicate geometries of the source, or those duplicating pReferenceDS (may be Nothing).
    ''' The same exact-duplicate removal the entry runs for points, which works for every geometry type.
    ''' </summary>
    Public Function ABRemoveDuplicatesPolygonFeatures(ByVal pSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                      ByVal sAlgOption As String, ByVal pReferenceDS As DatasetHandle) As DatasetHandle
        Return KeyValueSelectors.ABRemoveDuplicatesLinearFeatures(pSourceDS, sOutFName, 0, sAlgOption, pReferenceDS)
    End Function

End Module
End Namespace
