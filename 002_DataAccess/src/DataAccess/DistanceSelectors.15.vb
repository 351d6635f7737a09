Option Strict On

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ''' <summary>
    ''' Reverses lines so that Z falls (bDownSlope) or rises along them.
    ''' </summary>
    Public Function FlipPolylinesZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                   ByVal bDownSlope As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Generalizes (bGeneralize True) or densifies (False) the lines with dTolerance.
    ''' </summary>
    Public Function GenerDensifyPolylinesSmoothBZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                                  ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Smooths lines by Bezier, B-spline or tension spline (sSmoothMethod), keeping Z; iShapeParameter is freedom or tension.
    ''' </summary>
    Public Function InterpolatePolylinesZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                          ByVal sSmoothMethod As String, ByVal iSmoothness As Integer,
                                          ByVal iShapeParameter As Integer, ByVal dDensify As Double,
                                          ByVal dGeneralize As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
