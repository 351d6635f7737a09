Option Strict On

' Workers of GeometryTools that the entry points of AlneRix/CYVOVOOutRun.11.vb call.

Namespace DataAccess
Partial Module GeometryTools

    ''' <summary>
    ''' Writes the largest circle inside each polygon.
    ''' </summary>
    Public Function ogrCreateDataSetMaxInscribedCircles(ByVal inDs As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the point of each polygon farthest from its boundary.
    ''' </summary>
    Public Function ogrCreateDataSetDeepestPoints(ByVal inDs As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes one derived polygon per feature: "ShpArea(Sq Units)" circle, "Envelope", "Circle", "ConvexPolygon" or "Rectangle".
    ''' </summary>
    Public Function ogrCreateDataSetByType(ByVal inDs As DatasetHandle, ByVal sOutFName As String,
                                           ByVal sType As String, ByVal sAlign As String,
                                           ByVal dExpandDistance As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
