Option Strict On

' Workers of GeoprocessingTools2 that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools2

    ''' <summary>
    ''' Writes the outer boundary of the polygon set; the entry passes False as bOption.
    ''' </summary>
    Public Function PolygonOuterBoundary(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                         ByVal bOption As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Buffers polygons so that neighbouring buffers do not overlap.
    ''' </summary>
    Public Function BufferPolygonsNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dBufferDist As Double, ByVal sPolygonIDField As String,
                                             ByVal bMerge As Boolean, ByVal sPrecision As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Buffers lines so that neighbouring buffers do not overlap.
    ''' </summary>
    Public Function BufferPolylinesNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sPolylineIDField As String, ByVal dBufferDist As Double,
                                              ByVal sBufferField As String, ByVal sPrecision As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Buffers points so that neighbouring buffers do not overlap.
    ''' </summary>
    Public Function BufferPointsNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                           ByVal dBufferDist As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
