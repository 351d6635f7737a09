Option Strict On

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.14.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ''' <summary>
    ''' Closes gaps up to dMaxGapToFill between contour ends of equal elevation.
    ''' </summary>
    Public Function CleanContourGaps(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal sElevationField As String, ByVal dMaxGapToFill As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Splits the lines where the reference lines cross them.
    ''' </summary>
    Public Function SplitPolylinesWithLines(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                            ByVal sOutFName As String,
                                            ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Splits the lines at reference features within dSearchTol.
    ''' </summary>
    Public Function SplitPolylinesWithFeatures(ByVal apInDataset As DatasetHandle,
                                               ByVal apRefDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal dSearchTol As Double,
                                               ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Snaps vertices, nodes or edges of the lines to reference lines within dSnapTol.
    ''' </summary>
    Public Function SnapPolylinesToLines(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                         ByVal sOutFName As String, ByVal dSnapTol As Double,
                                         ByVal sErrorMsgsFName As String, ByVal sProblemFeatsFName As String,
                                         ByVal sSnapWhat As String, ByVal sSnapToWhat As String,
                                         ByVal bSnapToZ As Boolean, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Snaps vertices, nodes or edges of the lines to non-line reference features within dSnapTol.
    ''' </summary>
    Public Function SnapPolylinesToFeatures(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                            ByVal sOutFName As String, ByVal dSnapTol As Double,
                                            ByVal sErrorMsgsFName As String, ByVal sProblemFeatsFName As String,
                                            ByVal sSnapWhat As String, ByVal bSnapToZ As Boolean,
                                            ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Splits the lines by sSplitOption and dSplitTol.
    ''' </summary>
    Public Function SplitPolylines(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sSplitOption As String, ByVal dSplitTol As Double,
                                   ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Adds minimum and maximum Z and direction to each line.
    ''' </summary>
    Public Function PolylineZCharacteristics(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                             ByVal iLinearPrecision As Integer, ByVal iAngularPrecision As Integer,
                                             ByVal dNodata As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Adds length and shape measures (fractal dimension optional) to each line.
    ''' </summary>
    Public Function PolylineCharacteristics(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                            ByVal iPrecision As Integer, ByVal bCalculateFract As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Reverses each line so that it starts at the position sFlipPointLocation names.
    ''' </summary>
    Public Function FlipPolylinesBasedOnPoint(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sFlipPointLocation As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
