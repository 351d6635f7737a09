Option Strict On

' Workers of DuplicateRemovalTool that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module DuplicateRemovalTool

    ''' <summary>
    ''' Intersects polygons without topology, carrying both attribute sets.
    ''' </summary>
    Public Function IntersectPolygons(ByVal pInDataset As DatasetHandle, ByVal pIntersectDataset As DatasetHandle,
                                      ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Appends two layers, keeping all fields or only the input's; the entry passes "", "" and True.
    ''' </summary>
    Public Function MergeLayers(ByVal pInDataset As DatasetHandle, ByVal pMrgDataset As DatasetHandle,
                                ByVal sOutFName As String, ByVal bAllAttributes As Boolean,
                                ByVal sSubsysName As String, ByVal sSubsysCode As String,
                                ByVal bForceTopology As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Erases the erase polygons from the input polygons without topology.
    ''' </summary>
    Public Function ErasePolygons(ByVal pInDataset As DatasetHandle, ByVal pEraseDataset As DatasetHandle,
                                  ByVal sOutFName As String, ByVal sFuncName As String, ByVal sMessage As String,
                                  ByVal bForceTopology As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Clips the input polygons to the clip polygons without topology.
    ''' </summary>
    Public Function ClipPolygons(ByVal pInDataset As DatasetHandle, ByVal pClipDataset As DatasetHandle,
                                 ByVal sOutFName As String, ByVal sFuncName As String, ByVal sMessage As String,
                                 ByVal bForceTopology As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Clips (bClip True) or erases (False) features of a type other than Polygon/LineString with the overlay polygons.
    ''' </summary>
    Public Function OverlayLines(ByVal pInDataset As DatasetHandle, ByVal pOverlayDataset As DatasetHandle,
                                 ByVal sOutFName As String, ByVal bClip As Boolean, ByVal sFuncName As String,
                                 ByVal sMessage As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
