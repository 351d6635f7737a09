Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Intersects polygons with topology, carrying both attribute sets.
    ''' </summary>
    Public Function IntersectWithTopology(ByVal pInDataset As DatasetHandle, ByVal pIntersectDataset As DatasetHandle,
                                          ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input polygons, with topology.
    ''' </summary>
    Public Function ErasePolygonsWithTopology(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                              ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input lines, with topology.
    ''' </summary>
    Public Function EraseLinesWithTopology(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                           ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Clips the input polygons to the clip polygons, with topology.
    ''' </summary>
    Public Function ClipPolygonsWithTopology(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                             ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Clips the input lines to the clip polygons, with topology.
    ''' </summary>
    Public Function ClipLinesWithTopology(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                          ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
