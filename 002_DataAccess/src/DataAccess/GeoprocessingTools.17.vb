Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.17.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Merges the selected small polygons into a neighbour; the entry passes "Area", 0 and "".
    ''' </summary>
    Public Function EliminatePolygons(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                      ByVal sCriterion As String, ByVal sEliminationMethod As String,
                                      ByVal sExpression As String, ByVal dRatio As Double, ByVal sJoinField As String,
                                      ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
