Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.18.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Merges the selected polygons into the neighbour the elimination method picks.
    ''' </summary>
    Public Function General_EliminateGapOrIsland(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                                 ByVal sSelectionMethod As String, ByVal sEliminationMethod As String,
                                                 ByVal sExpression As String, ByVal dRatio As Double,
                                                 ByVal sJoinField As String, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Lists the pairs of polygons that touch, keyed by sLinkField.
    ''' </summary>
    Public Function General_PolygonAdjacency(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sLinkField As String, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the shared polygon boundaries once each, with optional label points.
    ''' </summary>
    Public Function General_PolygonToPolyline(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                              ByVal dFuzzy As Double, ByVal sLabelsFName As String,
                                              ByVal sLinkField As String, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Closes gaps and slivers between polygons within dFuzzy.
    ''' </summary>
    Public Function General_CleanGaps(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dFuzzy As Double, ByVal bCleanPolygons As Boolean,
                                      ByVal sOutputText As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
