Option Strict On

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Drops duplicate geometries of the source, or those duplicating pReferenceDS (may be Nothing); the entry passes 0 as dTolerance.
    ''' </summary>
    Public Function ABRemoveDuplicatesLinearFeatures(ByVal pSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                     ByVal dTolerance As Double, ByVal sAlgOption As String,
                                                     ByVal pReferenceDS As DatasetHandle) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
