Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Smooths the polygons; iShapeParameter is the smoothness, freedom or tension of the calling method.
    ''' </summary>
    Public Function bSmoothPolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String, ByVal sTypeName As String,
                                    ByVal iSmoothness As Integer, ByVal iShapeParameter As Integer,
                                    ByVal dDensify As Double, ByVal dGeneralize As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Snaps the polygons to the reference features within dSnapTol.
    ''' </summary>
    Public Function bSnapPolygons(ByVal pDS As DatasetHandle, ByVal pRefDs As DatasetHandle,
                                  ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapWhat As String,
                                  ByVal sSnapToWhat As String, ByVal bSnapToZ As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Splits the polygons by the reference lines.
    ''' </summary>
    Public Function bPartitionPolygons(ByVal pDS As DatasetHandle, ByVal pRefDs As DatasetHandle,
                                       ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
