Option Strict On

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.19.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Builds the centerline of each polygon within the width range.
    ''' </summary>
    Public Function PolygonToCenterlineV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dMaxWidth As Double, ByVal dMinWidth As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Merges polygons lying within dDistance of each other.
    ''' </summary>
    Public Function AggregatePolygonV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dDistance As Double, ByVal dMaxArea As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Densifies (bGeneralize False) or generalizes (True) the polygon boundaries.
    ''' </summary>
    Public Function DensifyPolygonsV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
