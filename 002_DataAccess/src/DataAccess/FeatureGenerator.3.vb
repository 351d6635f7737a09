Option Strict On

' Workers of FeatureGenerator that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module FeatureGenerator

    ''' <summary>
    ''' Places random points along each line, away from its ends (fixed or from fields); the entry passes 1000000 tries.
    ''' </summary>
    Public Function CreateRandomPointsOnPolylines(ByVal pLineDS As DatasetHandle, ByVal sOutFName As String,
                                                  ByVal sNumberPointsField As String, ByVal iNumberPoints As Integer,
                                                  ByVal dMinDistanceToEnds As Double, ByVal sDistToEndField As String,
                                                  ByVal iMaxTries As Integer) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Fills the extent with a grid of points (cell centres or intersections, per sGridType).
    ''' </summary>
    Public Function CreatePointGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dCellSizeX As Double,
                                    ByVal dCellSizeY As Double, ByVal pExtent As Envelope,
                                    ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows grid points from the lower-left origin.
    ''' </summary>
    Public Function CreatePointGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dLowerLeftX As Double,
                                    ByVal dLowerLeftY As Double, ByVal iNumColumns As Integer,
                                    ByVal iNumRows As Integer, ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
                                    ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Fills the extent with a grid of polygon cells of the type sGridType.
    ''' </summary>
    Public Function CreateVectorGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dCellSizeX As Double,
                                     ByVal dCellSizeY As Double, ByVal pExtent As Envelope,
                                     ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows polygon cells from the lower-left origin.
    ''' </summary>
    Public Function CreateVectorGrid(ByVal sOutFName As String, ByVal sGridType As String,
                                     ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double,
                                     ByVal iNumColumns As Integer, ByVal iNumRows As Integer,
                                     ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
                                     ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
