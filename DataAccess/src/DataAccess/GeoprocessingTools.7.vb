Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.7.vb call.
' The topology tools write only pieces of the input's kind (lines or points where shapes only
' touch are dropped), each feature as one multi-part geometry; DuplicateRemovalTool.OverlayLayer
' and IntersectLayers do the work.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Intersects polygons with topology, carrying both attribute sets: only the pieces of the
    ''' input's kind, as multi-part geometries (see DuplicateRemovalTool.IntersectLayers).
    ''' </summary>
    Public Function IntersectWithTopology(ByVal pInDataset As DatasetHandle, ByVal pIntersectDataset As DatasetHandle,
                                          ByVal sOutFName As String) As DatasetHandle
        Return DuplicateRemovalTool.IntersectLayers(pInDataset, pIntersectDataset, sOutFName, True)
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input polygons, with topology.
    ''' </summary>
    Public Function ErasePolygonsWithTopology(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                              ByVal sOutFName As String) As DatasetHandle
        Return DuplicateRemovalTool.OverlayLayer(pInDataset, pEraseDataset, sOutFName, False, True)
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input lines, with topology.
    ''' </summary>
    Public Function EraseLinesWithTopology(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                           ByVal sOutFName As String) As DatasetHandle
        Return DuplicateRemovalTool.OverlayLayer(pInDataset, pEraseDataset, sOutFName, False, True)
    End Function

    ''' <summary>
    ''' Clips the input polygons to the clip polygons, with topology.
    ''' </summary>
    Public Function ClipPolygonsWithTopology(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                             ByVal sOutFName As String) As DatasetHandle
        Return DuplicateRemovalTool.OverlayLayer(pInDataset, pClipDataset, sOutFName, True, True)
    End Function

    ''' <summary>
    ''' Clips the input lines to the clip polygons, with topology.
    ''' </summary>
    Public Function ClipLinesWithTopology(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                          ByVal sOutFName As String) As DatasetHandle
        Return DuplicateRemovalTool.OverlayLayer(pInDataset, pClipDataset, sOutFName, True, True)
    End Function

End Module
End Namespace
