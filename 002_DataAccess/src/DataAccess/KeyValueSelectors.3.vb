Option Strict On

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Builds "Convex" or "Concave" polygons around point clusters; the entry passes "" as sOutLinkName.
    ''' </summary>
    Public Function CreateClusterPolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String, ByVal dTol As Double,
                                          ByVal sOutLinkName As String, ByVal sPolygonType As String,
                                          ByVal sClusterPolygonType As String, ByVal sProcName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
