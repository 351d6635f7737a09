Option Strict On

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.10.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Scales the geometries about the origin given or taken from ETRefData (may be Nothing).
    ''' </summary>
    Public Function ScaleShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                ByVal dScaleFactorX As Double, ByVal dScaleFactorY As Double,
                                ByVal ETRefData As DatasetHandle, ByVal dOriginX As Double, ByVal dOriginY As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Rotates the geometries about the origin given or taken from ETRefData (may be Nothing).
    ''' </summary>
    Public Function RotateShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                                 ByVal dRotationAngle As Double, ByVal ETRefData As DatasetHandle,
                                 ByVal dOriginX As Double, ByVal dOriginY As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies the features sorted by field (field -> direction), numbering them in field sSortShapesID.
    ''' </summary>
    Public Function SortShapes(ByVal ETInData As DatasetHandle, ByVal sOutFName As String,
                               ByVal sortFields As Dictionary(Of String, String), ByVal sSortShapesID As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
