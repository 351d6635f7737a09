Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Builds polygons around clusters of points; dTol is the grid cell size that simplifies them (<= 0: none).
    ''' </summary>
    Public Function MakePolygonsFromPointsCS(ByVal pDS As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dTol As Double, ByVal bRemoveHoles As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
