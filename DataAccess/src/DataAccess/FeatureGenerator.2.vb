Option Strict On

' Workers of FeatureGenerator that the entry points of AlneRix/CYVOVOOutRun.2.vb call.

Imports OSGeo.OGR
Imports MelroDor.cyvoVoOutNames

Namespace DataAccess
Partial Module FeatureGenerator

    ''' <summary>
    ''' The tiles wizard's caption for tiles standing on a corner (its other caption, "Бок", stands
    ''' them on a side).
    ''' </summary>
    Private Const TileOrientationCorner As String = "Угол"

    ''' <summary>
    ''' Angle source that turns each polygon's grid by a random angle (the uniform points wizard).
    ''' </summary>
    Private Const AngleFromRandom As String = "random"

    Private ReadOnly InPolygonRandom As New Random()

    ''' <summary>
    ''' Covers the extent with square, hexagon or triangle tiles; pSpatialRef may be Nothing.
    ''' dSize is read by sSizeRepresents as CreateTilesOrigin reads it: the side, the distance from
    ''' the centre to a side, or from the centre to a corner. Tiles are laid from the extent's
    ''' lower-left corner; every tile that overlaps the extent is written whole.
    ''' </summary>
    Public Function CreateTilesFromExtent(ByVal sOutFName As String, ByVal pExtent As Envelope,
                                          ByVal sTileType As String, ByVal sOrientation As String,
                                          ByVal dSize As Double, ByVal sSizeRepresents As String,
                                          ByVal pSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Dim sType As String = LCase(sTileType)
        Dim iSides As Integer = TileSideCount(sType)
        If iSides = 0 OrElse dSize <= 0 Then Return Nothing

        Dim dHalf As Double = RandomSources.DegreesToRadians(180.0 / iSides)
        Dim dSide As Double
        Select Case LCase(sSizeRepresents)
            Case cmO_DISTANCELIMIT
                dSide = 2 * dSize * Math.Tan(dHalf)
            Case cmO_HEXAGONSIDELENGTH
                dSide = 2 * dSize * Math.Sin(dHalf)
            Case Else
                dSide = dSize
        End Select

        Dim bCorner As Boolean = (sOrientation = TileOrientationCorner)
        Dim steps() As Double = TileSteps(sType, bCorner, dSide)
        Dim iColumns As Integer = CInt(Math.Ceiling(pExtent.Width() / steps(0)))
        Dim iRows As Integer = CInt(Math.Ceiling(pExtent.Height() / steps(1)))

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, pSpatialRef)
        If hOut Is Nothing Then Return Nothing
        ' Tiles that only touch the extent, within rounding, stay out.
        Dim gExtent As Geometry = RingPolygon(New List(Of Double()) From {
            New Double() {pExtent.MinX, pExtent.MinY}, New Double() {pExtent.MaxX, pExtent.MinY},
            New Double() {pExtent.MaxX, pExtent.MaxY}, New Double() {pExtent.MinX, pExtent.MaxY}}).Buffer(-dSide * 0.000001)
        ' One more tile on each side catches the shifted rows and columns at the edges.
        For j As Integer = -1 To iRows + 1
            For i As Integer = -1 To iColumns + 1
                Dim gTile As Geometry = RingPolygon(TileVertices(sType, bCorner, dSide, i, j, pExtent.MinX, pExtent.MinY))
                If gTile.Intersects(gExtent) Then
                    WriteGeneratedFeature(hOut, gTile, Nothing)
                End If
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows tiles of side dWidth from the lower-left origin; pSpatialRef may be Nothing.
    ''' </summary>
    Public Function CreateTilesFromOrigin(ByVal sOutFName As String, ByVal sTileType As String,
                                          ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double,
                                          ByVal iNumColumns As Integer, ByVal iNumRows As Integer,
                                          ByVal sOrientation As String, ByVal dWidth As Double,
                                          ByVal pSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Dim sType As String = LCase(sTileType)
        If TileSideCount(sType) = 0 OrElse dWidth <= 0 OrElse iNumColumns <= 0 OrElse iNumRows <= 0 Then Return Nothing

        Dim bCorner As Boolean = (sOrientation = TileOrientationCorner)
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, pSpatialRef)
        If hOut Is Nothing Then Return Nothing
        For j As Integer = 0 To iNumRows - 1
            For i As Integer = 0 To iNumColumns - 1
                WriteGeneratedFeature(hOut, RingPolygon(TileVertices(sType, bCorner, dWidth, i, j, dLowerLeftX, dLowerLeftY)), Nothing)
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Builds a square grid in each polygon, cell size and angle fixed or from fields; bInsideOnly keeps inner cells only.
    ''' Otherwise every cell that overlaps the polygon is kept. Each cell carries its polygon's attributes.
    ''' </summary>
    Public Function CreateSquareGridsInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                ByVal sCellSizeField As String, ByVal dCellSize As Double,
                                                ByVal sAngleFrom As String, ByVal dAngle As Double,
                                                ByVal sAngleField As String, ByVal bInsideOnly As Boolean) As DatasetHandle
        Return EachPolygonGrid(pInDataset, sOutFName, wkbGeometryType.wkbPolygon, sCellSizeField, dCellSize, sAngleFrom, dAngle, sAngleField,
            Sub(hOut, f, g, grid, dSize)
                ' Cells are judged against the polygon grown (inside only) or shrunk by a rounding margin.
                Dim gTest As Geometry = g.Buffer(If(bInsideOnly, dSize, -dSize) * 0.000001)
                For j As Integer = 0 To grid.Rows - 1
                    For i As Integer = 0 To grid.Columns - 1
                        Dim gCell As Geometry = RingPolygon(New List(Of Double()) From {
                            grid.Corner(i, j), grid.Corner(i + 1, j), grid.Corner(i + 1, j + 1), grid.Corner(i, j + 1)})
                        If If(bInsideOnly, gCell.Within(gTest), gCell.Intersects(gTest)) Then
                            WriteGeneratedFeature(hOut, gCell, f)
                        End If
                    Next
                Next
            End Sub)
    End Function

    ''' <summary>
    ''' Builds a rotated grid of points in each polygon, spacing and angle fixed or from fields: the
    ''' centres of the square grid's cells that fall inside. Each point carries its polygon's attributes.
    ''' </summary>
    Public Function CreatePointsGridInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal sDistanceField As String, ByVal dDistance As Double,
                                               ByVal sAngleFrom As String, ByVal dAngle As Double,
                                               ByVal sAngleField As String) As DatasetHandle
        Return EachPolygonGrid(pInDataset, sOutFName, wkbGeometryType.wkbPoint, sDistanceField, dDistance, sAngleFrom, dAngle, sAngleField,
            Sub(hOut, f, g, grid, dSize)
                For Each p As Double() In grid.CentresInside(g)
                    WriteGeneratedFeature(hOut, PointAt(p), f)
                Next
            End Sub)
    End Function

    ''' <summary>
    ''' Places a fixed or field-given number of evenly spaced points in each polygon, at least
    ''' dMinDistanceToBoundary inside it: the centres of a turned grid of about the polygon's area
    ''' per point, narrowed until enough fall inside or widened while more than enough still do, thinned evenly
    ''' to the number. Each point carries its polygon's attributes.
    ''' </summary>
    Public Function CreatePointsUniformlyInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                    ByVal sNumberPointsField As String,
                                                    ByVal iNumberPoints As Integer, ByVal sAngleFrom As String,
                                                    ByVal dAngle As Double, ByVal sAngleField As String,
                                                    ByVal dMinDistanceToBoundary As Double) As DatasetHandle
        Dim iNumber As Integer, iAngle As Integer
        If Not InPolygonField(pInDataset, sNumberPointsField, iNumber) OrElse Not InPolygonField(pInDataset, sAngleField, iAngle) Then Return Nothing
        Dim hOut As DatasetHandle = InPolygonOutput(pInDataset, sOutFName, wkbGeometryType.wkbPoint)
        If hOut Is Nothing Then Return Nothing

        For Each f As Feature In InPolygonFeatures(pInDataset)
            Dim iCount As Integer = If(iNumber >= 0, f.GetFieldAsInteger(iNumber), iNumberPoints)
            Dim g As Geometry = InnerPart(f.GetGeometryRef(), dMinDistanceToBoundary)
            If g Is Nothing OrElse iCount <= 0 Then Continue For
            Dim dTurn As Double = InPolygonAngle(f, f.GetGeometryRef(), iAngle, sAngleFrom, dAngle)

            ' Cells of the polygon's area shared among the points; the spacing shrinks until enough
            ' of their centres fall inside.
            Dim dSpacing As Double = Math.Sqrt(g.Area() / iCount)
            Dim pts As List(Of Double()) = New TurnedCellGrid(g, dTurn, dSpacing).CentresInside(g)
            For k As Integer = 1 To 200
                If pts.Count >= iCount Then Exit For
                dSpacing *= 0.98
                pts = New TurnedCellGrid(g, dTurn, dSpacing).CentresInside(g)
            Next
            ' Too many: the spacing widens while enough of the centres still fall inside.
            For k As Integer = 1 To 200
                If pts.Count <= iCount Then Exit For
                Dim wider As List(Of Double()) = New TurnedCellGrid(g, dTurn, dSpacing * 1.02).CentresInside(g)
                If wider.Count < iCount Then Exit For
                dSpacing *= 1.02 : pts = wider
            Next
            Dim iFound As Integer = pts.Count
            Dim iKept As Integer = Math.Min(iCount, iFound)
            For k As Integer = 0 To iKept - 1
                WriteGeneratedFeature(hOut, PointAt(pts(CInt(Math.Floor((k + 0.5) * iFound / iKept)))), f)
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Places random points in each polygon with minimum spacings (fixed or from fields); the entry passes 100000 tries.
    ''' A polygon whose tries run out keeps the points placed so far. Each point carries its polygon's attributes.
    ''' </summary>
    Public Function CreatePointsRandomlyInPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                                   ByVal sNumberPointsField As String, ByVal iNumberPoints As Integer,
                                                   ByVal dMinDistanceBetween As Double,
                                                   ByVal dMinDistanceToBoundary As Double,
                                                   ByVal sBetweenField As String, ByVal sBoundaryField As String,
                                                   ByVal iMaxTries As Integer) As DatasetHandle
        Dim iNumber As Integer, iBetween As Integer, iBoundary As Integer
        If Not InPolygonField(pInDataset, sNumberPointsField, iNumber) OrElse Not InPolygonField(pInDataset, sBetweenField, iBetween) _
            OrElse Not InPolygonField(pInDataset, sBoundaryField, iBoundary) Then Return Nothing
        Dim hOut As DatasetHandle = InPolygonOutput(pInDataset, sOutFName, wkbGeometryType.wkbPoint)
        If hOut Is Nothing Then Return Nothing

        For Each f As Feature In InPolygonFeatures(pInDataset)
            Dim iCount As Integer = If(iNumber >= 0, f.GetFieldAsInteger(iNumber), iNumberPoints)
            Dim dBetween As Double = If(iBetween >= 0, f.GetFieldAsDouble(iBetween), dMinDistanceBetween)
            Dim dBoundary As Double = If(iBoundary >= 0, f.GetFieldAsDouble(iBoundary), dMinDistanceToBoundary)
            Dim g As Geometry = InnerPart(f.GetGeometryRef(), dBoundary)
            If g Is Nothing OrElse iCount <= 0 Then Continue For

            Dim e As New OSGeo.OGR.Envelope()
            g.GetEnvelope(e)
            Dim placed As New List(Of Double())
            For iTry As Integer = 1 To iMaxTries
                If placed.Count >= iCount Then Exit For
                Dim p() As Double = {e.MinX + InPolygonRandom.NextDouble() * (e.MaxX - e.MinX),
                                     e.MinY + InPolygonRandom.NextDouble() * (e.MaxY - e.MinY)}
                If placed.Exists(Function(q) Math.Sqrt((q(0) - p(0)) ^ 2 + (q(1) - p(1)) ^ 2) < dBetween) Then Continue For
                Dim gPoint As Geometry = PointAt(p)
                If g.Contains(gPoint) Then
                    placed.Add(p)
                    WriteGeneratedFeature(hOut, gPoint, f)
                End If
            Next
        Next
        Return hOut
    End Function

#Region "Tiles"

    ''' <summary>
    ''' Number of sides of a tile type (cmO_SQUAREGRID, cmO_HEXAGONGRID, cmO_TRIANGULARGRID); 0 for any other.
    ''' </summary>
    Private Function TileSideCount(ByVal sType As String) As Integer
        Select Case sType
            Case cmO_SQUAREGRID : Return 4
            Case cmO_HEXAGONGRID : Return 6
            Case cmO_TRIANGULARGRID : Return 3
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Distance between neighbouring columns and rows of tiles of side dSide (see TileVertices).
    ''' </summary>
    Private Function TileSteps(ByVal sType As String, ByVal bCorner As Boolean, ByVal dSide As Double) As Double()
        Dim dHeight As Double = dSide * Math.Sqrt(3) / 2
        Select Case sType
            Case cmO_SQUAREGRID
                If bCorner Then Return {dSide * Math.Sqrt(2), dSide * Math.Sqrt(2) / 2}
                Return {dSide, dSide}
            Case cmO_HEXAGONGRID
                If bCorner Then Return {2 * dHeight, 1.5 * dSide}
                Return {1.5 * dSide, 2 * dHeight}
            Case Else
                If bCorner Then Return {dHeight, dSide / 2}
                Return {dSide / 2, dHeight}
        End Select
    End Function

    ''' <summary>
    ''' Corners of tile (column i, row j) of side dSide, laid from (dX0, dY0), the lower-left of
    ''' tile (0, 0)'s box. On a side: squares in rows; hexagons flat-topped, odd columns half a tile
    ''' up; triangles in rows, pointing up and down in turn. On a corner: squares as diamonds, odd
    ''' rows half a diamond right; hexagons pointy-topped, odd rows half a tile right; triangles in
    ''' columns, pointing right and left in turn.
    ''' </summary>
    Private Function TileVertices(ByVal sType As String, ByVal bCorner As Boolean, ByVal dSide As Double,
                                  ByVal i As Integer, ByVal j As Integer,
                                  ByVal dX0 As Double, ByVal dY0 As Double) As List(Of Double())
        Dim v As New List(Of Double())
        Dim dHeight As Double = dSide * Math.Sqrt(3) / 2
        Select Case sType
            Case cmO_SQUAREGRID
                If bCorner Then
                    Dim d As Double = dSide * Math.Sqrt(2) / 2
                    Dim cx As Double = dX0 + d + 2 * d * i + d * (j And 1)
                    Dim cy As Double = dY0 + d + d * j
                    v.Add({cx, cy - d}) : v.Add({cx + d, cy}) : v.Add({cx, cy + d}) : v.Add({cx - d, cy})
                Else
                    Dim x As Double = dX0 + dSide * i, y As Double = dY0 + dSide * j
                    v.Add({x, y}) : v.Add({x + dSide, y}) : v.Add({x + dSide, y + dSide}) : v.Add({x, y + dSide})
                End If
            Case cmO_HEXAGONGRID
                Dim cx, cy, dStart As Double
                If bCorner Then
                    cx = dX0 + dHeight * (1 + 2 * i + (j And 1)) : cy = dY0 + dSide * (1 + 1.5 * j) : dStart = 30
                Else
                    cx = dX0 + dSide * (1 + 1.5 * i) : cy = dY0 + dHeight * (1 + 2 * j + (i And 1)) : dStart = 0
                End If
                For k As Integer = 0 To 5
                    Dim a As Double = RandomSources.DegreesToRadians(dStart + 60 * k)
                    v.Add({cx + dSide * Math.Cos(a), cy + dSide * Math.Sin(a)})
                Next
            Case Else
                Dim bFirst As Boolean = ((i + j) And 1) = 0
                If bCorner Then
                    Dim x As Double = dX0 + dHeight * i, y As Double = dY0 + dSide / 2 * j
                    If bFirst Then
                        v.Add({x, y}) : v.Add({x + dHeight, y + dSide / 2}) : v.Add({x, y + dSide})
                    Else
                        v.Add({x + dHeight, y}) : v.Add({x + dHeight, y + dSide}) : v.Add({x, y + dSide / 2})
                    End If
                Else
                    Dim x As Double = dX0 + dSide / 2 * i, y As Double = dY0 + dHeight * j
                    If bFirst Then
                        v.Add({x, y}) : v.Add({x + dSide, y}) : v.Add({x + dSide / 2, y + dHeight})
                    Else
                        v.Add({x, y + dHeight}) : v.Add({x + dSide / 2, y}) : v.Add({x + dSide, y + dHeight})
                    End If
                End If
        End Select
        Return v
    End Function

#End Region

#Region "Grids and points in polygons"

    ''' <summary>
    ''' Square cells of size dSize turned by dAngle degrees (anticlockwise), covering a geometry:
    ''' as many as its turned box needs, centred on that box.
    ''' </summary>
    Private Class TurnedCellGrid
        Public ReadOnly Columns As Integer
        Public ReadOnly Rows As Integer
        Private ReadOnly _u0, _v0, _size, _cos, _sin As Double

        Public Sub New(ByVal g As Geometry, ByVal dAngle As Double, ByVal dSize As Double)
            Dim a As Double = RandomSources.DegreesToRadians(dAngle)
            _cos = Math.Cos(a) : _sin = Math.Sin(a) : _size = dSize
            Dim box() As Double = TurnedBox(HullPoints(g), a)
            Columns = Math.Max(1, CInt(Math.Ceiling((box(1) - box(0)) / dSize - 0.000000001)))
            Rows = Math.Max(1, CInt(Math.Ceiling((box(3) - box(2)) / dSize - 0.000000001)))
            _u0 = (box(0) + box(1) - Columns * dSize) / 2 : _v0 = (box(2) + box(3) - Rows * dSize) / 2
        End Sub

        ''' <summary>
        ''' World coordinates of the point u cells along and v cells up from the grid's lower-left corner.
        ''' </summary>
        Public Function Corner(ByVal u As Double, ByVal v As Double) As Double()
            Dim du As Double = _u0 + u * _size, dv As Double = _v0 + v * _size
            Return {du * _cos - dv * _sin, du * _sin + dv * _cos}
        End Function

        ''' <summary>
        ''' Cell centres strictly inside g, row by row.
        ''' </summary>
        Public Function CentresInside(ByVal g As Geometry) As List(Of Double())
            Dim pts As New List(Of Double())
            For j As Integer = 0 To Rows - 1
                For i As Integer = 0 To Columns - 1
                    Dim p() As Double = Corner(i + 0.5, j + 0.5)
                    If g.Contains(PointAt(p)) Then pts.Add(p)
                Next
            Next
            Return pts
        End Function
    End Class

    ''' <summary>
    ''' Corners of the convex hull of g, the first repeated last (the envelope's for a hull without area).
    ''' </summary>
    Private Function HullPoints(ByVal g As Geometry) As List(Of Double())
        Dim pts As New List(Of Double())
        Dim hull As Geometry = g.ConvexHull()
        If hull IsNot Nothing AndAlso hull.GetGeometryType() = wkbGeometryType.wkbPolygon Then
            Dim ring As Geometry = hull.GetGeometryRef(0)
            For k As Integer = 0 To ring.GetPointCount() - 1
                pts.Add({ring.GetX(k), ring.GetY(k)})
            Next
        Else
            Dim e As New OSGeo.OGR.Envelope()
            g.GetEnvelope(e)
            pts.AddRange({New Double() {e.MinX, e.MinY}, New Double() {e.MaxX, e.MinY}, New Double() {e.MaxX, e.MaxY},
                          New Double() {e.MinX, e.MaxY}, New Double() {e.MinX, e.MinY}})
        End If
        Return pts
    End Function

    ''' <summary>
    ''' {uMin, uMax, vMin, vMax} of the points in the frame turned by a radians.
    ''' </summary>
    Friend Function TurnedBox(ByVal pts As List(Of Double()), ByVal a As Double) As Double()
        Dim box() As Double = {Double.MaxValue, Double.MinValue, Double.MaxValue, Double.MinValue}
        For Each p As Double() In pts
            Dim u As Double = p(0) * Math.Cos(a) + p(1) * Math.Sin(a)
            Dim v As Double = -p(0) * Math.Sin(a) + p(1) * Math.Cos(a)
            box(0) = Math.Min(box(0), u) : box(1) = Math.Max(box(1), u)
            box(2) = Math.Min(box(2), v) : box(3) = Math.Max(box(3), v)
        Next
        Return box
    End Function

    ''' <summary>
    ''' Writes, through writeCells, the turned grid of each polygon: cell size and angle fixed or
    ''' from the named fields. Nothing when a named field is missing or the output cannot be made.
    ''' </summary>
    Private Function EachPolygonGrid(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String, ByVal eType As wkbGeometryType,
                                     ByVal sSizeField As String, ByVal dSize As Double,
                                     ByVal sAngleFrom As String, ByVal dAngle As Double, ByVal sAngleField As String,
                                     ByVal writeCells As Action(Of DatasetHandle, Feature, Geometry, TurnedCellGrid, Double)) As DatasetHandle
        Dim iSize As Integer, iAngle As Integer
        If Not InPolygonField(pInDataset, sSizeField, iSize) OrElse Not InPolygonField(pInDataset, sAngleField, iAngle) Then Return Nothing
        Dim hOut As DatasetHandle = InPolygonOutput(pInDataset, sOutFName, eType)
        If hOut Is Nothing Then Return Nothing

        For Each f As Feature In InPolygonFeatures(pInDataset)
            Dim g As Geometry = f.GetGeometryRef()
            Dim dCell As Double = If(iSize >= 0, f.GetFieldAsDouble(iSize), dSize)
            If g Is Nothing OrElse dCell <= 0 Then Continue For
            writeCells(hOut, f, g, New TurnedCellGrid(g, InPolygonAngle(f, g, iAngle, sAngleFrom, dAngle), dCell), dCell)
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Index of the named field of the input layer (-1 when the name is empty); False when a named
    ''' field is missing.
    ''' </summary>
    Friend Function InPolygonField(ByVal pInDataset As DatasetHandle, ByVal sField As String, ByRef iField As Integer) As Boolean
        iField = -1
        If String.IsNullOrWhiteSpace(sField) Then Return True
        iField = pInDataset.ActiveLayer.GetLayerDefn().GetFieldIndex(Trim(sField))
        Return iField >= 0
    End Function

    ''' <summary>
    ''' The output layer in the input's spatial reference, with the input's fields.
    ''' </summary>
    Friend Function InPolygonOutput(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal eType As wkbGeometryType) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, pInDataset.ActiveLayer.GetSpatialRef())
        If hOut IsNot Nothing Then hOut.CopyFields(pInDataset)
        Return hOut
    End Function

    ''' <summary>
    ''' The features of a layer in reading order, each released when the next is read.
    ''' </summary>
    Friend Iterator Function InPolygonFeatures(ByVal pInDataset As DatasetHandle) As IEnumerable(Of Feature)
        pInDataset.ActiveLayer.ResetReading()
        Dim f As Feature = pInDataset.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Yield f
            f.Dispose()
            f = pInDataset.ActiveLayer.GetNextFeature()
        End While
    End Function

    ''' <summary>
    ''' The grid angle of one polygon, in degrees: from the angle field when one is named; along the
    ''' longest side of its convex hull (string-table entry 106141) or of its smallest enclosing
    ''' rectangle (106118); random; else the given angle.
    ''' </summary>
    Private Function InPolygonAngle(ByVal f As Feature, ByVal g As Geometry, ByVal iAngleField As Integer,
                                    ByVal sAngleFrom As String, ByVal dAngle As Double) As Double
        If iAngleField >= 0 Then Return f.GetFieldAsDouble(iAngleField)
        If sAngleFrom = AngleFromRandom Then Return InPolygonRandom.NextDouble() * 90
        Dim bLongest As Boolean = (sAngleFrom = StringDecoder.Decode(106141))
        If Not bLongest AndAlso sAngleFrom <> StringDecoder.Decode(106118) Then Return dAngle

        Dim pts As List(Of Double()) = HullPoints(g)
        Dim dBest As Double = Double.MaxValue, dBestAngle As Double = dAngle
        For k As Integer = 0 To pts.Count - 2
            Dim dx As Double = pts(k + 1)(0) - pts(k)(0), dy As Double = pts(k + 1)(1) - pts(k)(1)
            Dim a As Double = Math.Atan2(dy, dx)
            Dim box() As Double = TurnedBox(pts, a)
            Dim dScore As Double = If(bLongest, -Math.Sqrt(dx * dx + dy * dy), (box(1) - box(0)) * (box(3) - box(2)))
            If dScore < dBest Then
                dBest = dScore
                dBestAngle = a * 180 / Math.PI
            End If
        Next
        Return dBestAngle
    End Function

    ''' <summary>
    ''' The polygon shrunk by dDistance (itself when dDistance is not positive); Nothing when nothing is left.
    ''' </summary>
    Private Function InnerPart(ByVal g As Geometry, ByVal dDistance As Double) As Geometry
        If g Is Nothing Then Return Nothing
        Dim gInner As Geometry = If(dDistance > 0, g.Buffer(-dDistance), g)
        If gInner Is Nothing OrElse gInner.IsEmpty() Then Return Nothing
        Return gInner
    End Function

#End Region

    Private Function RingPolygon(ByVal corners As List(Of Double())) As Geometry
        Dim ring As New Geometry(wkbGeometryType.wkbLinearRing)
        For Each p As Double() In corners
            ring.AddPoint_2D(p(0), p(1))
        Next
        ring.AddPoint_2D(corners(0)(0), corners(0)(1))
        Dim g As New Geometry(wkbGeometryType.wkbPolygon)
        g.AddGeometryDirectly(ring)
        Return g
    End Function

    Friend Function PointAt(ByVal p As Double()) As Geometry
        Dim g As New Geometry(wkbGeometryType.wkbPoint)
        g.AddPoint_2D(p(0), p(1))
        Return g
    End Function

    ''' <summary>
    ''' Writes one feature with the geometry and, when fSource is given, its attributes.
    ''' </summary>
    Friend Sub WriteGeneratedFeature(ByVal hOut As DatasetHandle, ByVal g As Geometry, ByVal fSource As Feature)
        Using fNew As New Feature(hOut.ActiveLayer.GetLayerDefn())
            fNew.SetGeometry(g)
            If fSource IsNot Nothing Then DatasetHandle.CopyAttributes(fSource, fNew)
            hOut.ActiveLayer.CreateFeature(fNew)
        End Using
    End Sub

End Module
End Namespace
