Option Strict On

' Workers of RouteToolFactory that the entry points of AlneRix/CYVOVOOutRun.vb call.

Namespace DataAccess
Partial Module RouteToolFactory

    ''' <summary>
    ''' Joins the events of one route key and dissolve value whose measure ranges meet end to start.
    ''' </summary>
    Public Function ConcatenateEvents(ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sEventKeyFieldName As String, ByVal sFromMeasureField As String,
                                      ByVal sToMeasureField As String, ByVal sDissolveFieldName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Merges the events of one route key and dissolve value whose measure ranges overlap or touch.
    ''' </summary>
    Public Function DissolveEvents(ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sEventKeyFieldName As String, ByVal sFromMeasureField As String,
                                   ByVal sToMeasureField As String, ByVal sDissolveFieldName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds point or line features from route events (dynamic segmentation).
    ''' </summary>
    Public Function ReconstructEventsFromRouteEvents(ByVal pInRouteDataset As DatasetHandle,
                                                     ByVal pEventTable As DatasetHandle, ByVal sOutFName As String,
                                                     ByVal sRouteKeyFieldName As String, ByVal sEventType As String,
                                                     ByVal sEventKeyFieldName As String,
                                                     ByVal sFromMeasureField As String,
                                                     ByVal sToMeasureField As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Locates points along the routes within the search tolerance, as an event table or features.
    ''' </summary>
    Public Function LocatePointsAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                            ByVal sOutFName As String, ByVal sRouteIDField As String,
                                            ByVal dSearchTol As Single, ByVal bTable As Boolean,
                                            ByVal bAttributes As Boolean, ByVal sLogfileName As String,
                                            ByVal sSupplimentaryMessage As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Locates lines along the routes within the search tolerance, as from/to measure events or features.
    ''' </summary>
    Public Function LocateLinesAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                           ByVal sOutFName As String, ByVal sRouteIDField As String,
                                           ByVal dSearchTol As Double, ByVal bTable As Boolean,
                                           ByVal bAttributes As Boolean, ByVal sLogfileName As String,
                                           ByVal sSupplimentaryMessage As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Locates the route stretches that polygons overlap, as from/to measure events or features.
    ''' </summary>
    Public Function LocatePolyAlongRoutes(ByVal pInDataset As DatasetHandle, ByVal pRouteDataset As DatasetHandle,
                                          ByVal sOutFName As String, ByVal sRouteIDField As String,
                                          ByVal bTable As Boolean, ByVal bAttributes As Boolean,
                                          ByVal sLogfileName As String, ByVal sSupplimentaryMessage As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Rewrites route measures from calibration points; oMeasureMethod True interpolates event positions, False keeps them.
    ''' </summary>
    Public Function CalibrateRoute(ByVal pInRouteDataset As DatasetHandle,
                                   ByVal pCalibrationPointsDataset As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sRouteKeyFieldName As String, ByVal sPointKeyFieldName As String,
                                   ByVal dSearchTol As Double, ByVal bUseM As Boolean, ByVal sMFieldName As String,
                                   ByVal oMeasureMethod As Boolean, ByVal bExtrapolateBefore As Boolean,
                                   ByVal bInterpolateBetween As Boolean, ByVal bExtrapolateAfter As Boolean,
                                   ByVal bIgnoreGaps As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds one route per ID from lines, measured by length from the corner that sCoordinatePriority names.
    ''' </summary>
    Public Function CreateRoutesFromCoordinates(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                ByVal sIDFieldName As String, ByVal sCoordinatePriority As String,
                                                ByVal bIgnoreSpatialGaps As Boolean, ByVal sMeasureField1 As String,
                                                ByVal iMaxSegments As Integer) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds one route per ID from lines, measured from the from/to measure fields.
    ''' </summary>
    Public Function CreateRoutesFromMeasures(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sIDFieldName As String, ByVal sMeasureField1 As String,
                                             ByVal sMeasureField2 As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
