Option Strict On

' Workers of FeatureGenerator that the entry points of AlneRix/CYVOVOOutRun.2.vb call.

Namespace DataAccess
Partial Module FeatureGenerator

    ''' <summary>
    ''' Covers the extent with square, hexagon or triangle tiles; pSpatialRef may be Nothing.
    ''' </summary>
    Public Function CreateTilesFromExtent(ByVal sOutFName As String, ByVal pExtent As Envelope,
                                          ByVal sTileType As String, ByVal sOrientation As String,
                                          ByVal dSize As Double, ByVal sSizeRepresents As String,
                                          ByVal pSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows tiles of width dWidth from the lower-left origin; pSpatialRef may be Nothing.
    ''' </summary>
    Public Function CreateTilesFromOrigin(ByVal sOutFName As String, ByVal sTileType As String,
                                          ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double,
                                          ByVal iNumColumns As Integer, ByVal iNumRows As Integer,
                                          ByVal sOrientation As String, ByVal dWidth As Double,
                                          ByVal pSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds a square grid in each polygon, cell size and angle fixed or from fields; bInsideOnly keeps inner cells only.
    ''' </summary>
    Public Function CreateSquareGridsInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                ByVal sCellSizeField As String, ByVal dCellSize As Double,
                                                ByVal sAngleFrom As String, ByVal dAngle As Double,
                                                ByVal sAngleField As String, ByVal bInsideOnly As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds a rotated grid of points in each polygon, spacing and angle fixed or from fields.
    ''' </summary>
    Public Function CreatePointsGridInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal sDistanceField As String, ByVal dDistance As Double,
                                               ByVal sAngleFrom As String, ByVal dAngle As Double,
                                               ByVal sAngleField As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Places a fixed or field-given number of evenly spaced points in each polygon, away from its boundary.
    ''' </summary>
    Public Function CreatePointsUniformlyInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                    ByVal sNumberPointsField As String,
                                                    ByVal iNumberPoints As Integer, ByVal sAngleFrom As String,
                                                    ByVal dAngle As Double, ByVal sAngleField As String,
                                                    ByVal dMinDistanceToBoundary As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Places random points in each polygon with minimum spacings (fixed or from fields); the entry passes 100000 tries.
    ''' </summary>
    Public Function CreatePointsRandomlyInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                   ByVal sNumberPointsField As String, ByVal iNumberPoints As Integer,
                                                   ByVal dMinDistanceBetween As Double,
                                                   ByVal dMinDistanceToBoundary As Double,
                                                   ByVal sBetweenField As String, ByVal sBoundaryField As String,
                                                   ByVal iMaxTries As Integer) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
