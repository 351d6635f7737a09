Option Strict On

' Workers of GeometryConverter that the entry points of AlneRix/CYVOVOOutRun.16.vb call.

Namespace DataAccess
Partial Module GeometryConverter

    ''' <summary>
    ''' Turns each multipoint into a polyline.
    ''' </summary>
    Public Function MultipointsToPolylines(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                           ByVal sOutFormat As String, ByVal bKeepZ As Boolean,
                                           ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Turns each polyline into a multipoint of its vertices.
    ''' </summary>
    Public Function PolylinesToMultipoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                           ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Groups points by sIdField, ordered by sOrderField, into polylines, polygons or multipoints (sOutGeometry).
    ''' </summary>
    Public Function PointsToLines(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String, ByVal sIdField As String,
                                  ByVal sOrderField As String, ByVal sOutGeometry As String,
                                  ByVal sZFieldName As String, ByVal sMFieldName As String, ByVal sLinkField As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Splits each multipoint into points.
    ''' </summary>
    Public Function MultipointsToPoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                        ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Places points at the vertices, nodes or middle of each line (sOption).
    ''' </summary>
    Public Function PolylinesToPoints(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sOption As String, ByVal bRemoveDuplicates As Boolean,
                                      ByVal sToolName As String, ByVal sXTND_NAME As String,
                                      ByVal bPosition As Boolean, ByVal bAngle As Boolean, ByVal bKeepZ As Boolean,
                                      ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
