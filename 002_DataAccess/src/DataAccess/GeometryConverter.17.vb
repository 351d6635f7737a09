Option Strict On

' Workers of GeometryConverter that the entry points of AlneRix/CYVOVOOutRun.17.vb call.

Namespace DataAccess
Partial Module GeometryConverter

    ''' <summary>
    ''' Copies the features as 3D with Z from sZFieldName, adding M when bM.
    ''' </summary>
    Public Function ConvertToShapeZ(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sZFieldName As String, ByVal bM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies points with Z and M from the fields; the entry passes "" as sOption.
    ''' </summary>
    Public Function ConvertPointsToZM(ByVal pFC As DatasetHandle, ByVal sOutFName As String, ByVal sOption As String,
                                      ByVal sZFieldName As String, ByVal sMFieldName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Turns polygon rings into polylines.
    ''' </summary>
    Public Function ConvertPolygonsToPolylines(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                               ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes centroids or exterior, interior or all vertices of the polygons (sOption).
    ''' </summary>
    Public Function ConvertPolygonsToPoints(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                            ByVal sOption As String, ByVal bRemoveDuplicates As Boolean,
                                            ByVal sProcLogPath As String, ByVal sResultFileName As String,
                                            ByVal bPosition As Boolean, ByVal bKeepZ As Boolean,
                                            ByVal bKeepM As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds polygons from closed lines or line chains, closing within dTol when forced.
    ''' </summary>
    Public Function ConvertPolylinesToPolygons(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                               ByVal bUsePolylineChains As Boolean, ByVal bForceClosure As Boolean,
                                               ByVal dTol As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
