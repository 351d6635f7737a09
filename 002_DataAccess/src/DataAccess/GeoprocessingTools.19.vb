Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.19.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Cleans polygon topology within dFuzzy, writing overlaps to sOverlapsName.
    ''' </summary>
    Public Function CleanPolygonsV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal dFuzzy As Double, ByVal sOverlapsName As String, ByVal sSortField As String,
                                    ByVal sCaption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds polygons from arcs, with attributes from pLabelDataset (may be Nothing); the entry passes True as bOption.
    ''' </summary>
    Public Function ConstructPolygons2(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dFuzzy As Double, ByVal pLabelDataset As DatasetHandle,
                                       ByVal bOption As Boolean, ByVal sCaption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds the centerlines of the polygons within the width range.
    ''' </summary>
    Public Function CreateCenterlines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dMaxWidth As Double, ByVal dMinWidth As Double, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Merges polygons lying within dDistance of each other.
    ''' </summary>
    Public Function AggregatePolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dDistance As Double, ByVal dMaxArea As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds a concave hull around the features with dDistance.
    ''' </summary>
    Public Function CreateConcaveHull(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dDistance As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Densifies the polygon boundaries with dTolerance; the entry passes False.
    ''' </summary>
    Public Function DensifyPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Generalizes the polygon boundaries with dTolerance; the entry passes True.
    ''' </summary>
    Public Function GeneralizePolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
