Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Writes a line from each point to its nearest neighbour point, no longer than dCutOff.
    ''' </summary>
    Public Function FindClosestPoint(ByVal oInDS As DatasetHandle, ByVal sOutFName As String, ByVal dCutOff As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Connects each point to its closest point within dCutOff; bAddDuplicates keeps both A-B and B-A.
    ''' </summary>
    Public Function ConnectToClosestPoint(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dCutOff As Double, ByVal bAddDuplicates As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Chains unordered points into polylines with segments no longer than dMaxGap.
    ''' </summary>
    Public Function ConnectUnstructuredPoints(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                              ByVal dMaxGap As Double, ByVal bAvoidLoops As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds Thiessen (Voronoi) polygons of the points; bAttributes copies the point attributes.
    ''' </summary>
    Public Function BuildThiessen(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                  ByVal dBufferDistance As Double, ByVal bAttributes As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds one convex hull polygon around all the points.
    ''' </summary>
    Public Function ConvexHull(ByVal oInDS As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
