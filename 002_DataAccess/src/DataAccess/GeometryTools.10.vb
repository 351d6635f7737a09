Option Strict On

' Workers of GeometryTools that the entry points of AlneRix/CYVOVOOutRun.10.vb call.

Namespace DataAccess
Partial Module GeometryTools

    ''' <summary>
    ''' Computes the distance and direction of each segment, optionally with end coordinates and Z.
    ''' </summary>
    Public Function CogoInverse(ByVal ETInData As DatasetHandle, ByVal sOutFName As String, ByVal bCoords As Boolean,
                                ByVal bZattrib As Boolean, ByVal sDirType As String, ByVal sDirUnits As String,
                                ByVal iLinearPrecision As Integer, ByVal iAngularPrecision As Integer) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Places points at dAlong along each line, offset dOffset to sSide.
    ''' </summary>
    Public Function PointsAlongPolylines(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                         ByVal dAlong As Double, ByVal sSide As String, ByVal dOffset As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Draws perpendicular station lines every dStationDistance on sSide, of fixed or field length.
    ''' </summary>
    Public Function CreateStationLines(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dStationDistance As Double, ByVal sSide As String,
                                       ByVal sLengthFrom As String, ByVal dLength As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds a pie segment at each point from its distance, direction and angle fields.
    ''' </summary>
    Public Function PointsToPieSegments(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                        ByVal sDistField As String, ByVal sDirField As String,
                                        ByVal sAngleField As String, ByVal sDirType As String,
                                        ByVal sDirUnits As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Draws a line from each point along the direction for the distance in its fields.
    ''' </summary>
    Public Function LinesFromPointDirDist(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                          ByVal sDistField As String, ByVal sDirField As String,
                                          ByVal sDirType As String, ByVal sDirUnits As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
