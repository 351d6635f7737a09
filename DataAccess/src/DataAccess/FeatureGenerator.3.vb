Option Strict On

Imports OSGeo.OGR

' Workers of FeatureGenerator that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module FeatureGenerator

    ''' <summary>
    ''' Places random points along each line, away from its ends (fixed or from fields); the entry passes 1000000 tries.
    ''' A point keeps at least the minimum distance, measured along the line, from every vertex of its
    ''' line (ends included); a line with no such place gets no points. The count and distance come
    ''' from the named fields when given, else from iNumberPoints and dMinDistanceToEnds. iMaxTries
    ''' caps the random draws per line. Each point carries its line's attributes.
    ''' </summary>
    Public Function CreateRandomPointsOnPolylines(ByVal pLineDS As DatasetHandle, ByVal sOutFName As String,
                                                  ByVal sNumberPointsField As String, ByVal iNumberPoints As Integer,
                                                  ByVal dMinDistanceToEnds As Double, ByVal sDistToEndField As String,
                                                  ByVal iMaxTries As Integer) As DatasetHandle
        Dim oInLayer As Layer = pLineDS.ActiveLayer
        Dim oInDefn As FeatureDefn = oInLayer.GetLayerDefn()
        Dim iNumField As Integer = -1
        Dim iDistField As Integer = -1
        If Trim(sNumberPointsField).Length > 0 Then iNumField = oInDefn.GetFieldIndex(sNumberPointsField)
        If Trim(sDistToEndField).Length > 0 Then iDistField = oInDefn.GetFieldIndex(sDistToEndField)
        If (Trim(sNumberPointsField).Length > 0 AndAlso iNumField < 0) OrElse (Trim(sDistToEndField).Length > 0 AndAlso iDistField < 0) Then
            GeneralConstants.WriteToLogFile("Field not found in the input dataset.", "CreateRandomPointsOnPolylines", False)
            Return Nothing
        End If

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, oInLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pLineDS)
        Dim oOutDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        Dim oRandom As New Random()

        hOut.ActiveLayer.StartTransaction()
        oInLayer.ResetReading()
        Dim f As Feature = oInLayer.GetNextFeature()
        While f IsNot Nothing
            Dim iCount As Integer = If(iNumField >= 0, f.GetFieldAsInteger(iNumField), iNumberPoints)
            Dim dMin As Double = If(iDistField >= 0, f.GetFieldAsDouble(iDistField), dMinDistanceToEnds)
            For Each xy As Double() In RandomPointsAlongLine(f.GetGeometryRef(), iCount, dMin, iMaxTries, oRandom)
                Using fOut As New Feature(oOutDefn)
                    DatasetHandle.CopyAttributes(f, fOut)
                    Using g As New Geometry(wkbGeometryType.wkbPoint)
                        g.AddPoint_2D(xy(0), xy(1))
                        fOut.SetGeometry(g)
                    End Using
                    hOut.ActiveLayer.CreateFeature(fOut)
                End Using
            Next
            f.Dispose()
            f = oInLayer.GetNextFeature()
        End While
        hOut.ActiveLayer.CommitTransaction()
        Return hOut
    End Function

    ''' <summary>
    ''' Up to iCount random positions on the line (all its parts), each at least dMin along the line
    ''' from the nearest vertex. Every segment is a stretch between two vertices, so a position's
    ''' nearest vertex is one of its own segment's ends.
    ''' </summary>
    Private Function RandomPointsAlongLine(ByVal oLine As Geometry, ByVal iCount As Integer, ByVal dMin As Double,
                                           ByVal iMaxTries As Integer, ByVal oRandom As Random) As List(Of Double())
        Dim result As New List(Of Double())
        If oLine Is Nothing OrElse iCount <= 0 Then Return result
        ' Segments as x1, y1, x2, y2, length, with the measure where each starts.
        Dim segs As New List(Of Double())
        Dim starts As New List(Of Double)
        Dim dTotal As Double = 0
        Dim bRoom As Boolean = False
        Dim parts As New List(Of Geometry)
        If oLine.GetGeometryCount() > 0 Then
            For k As Integer = 0 To oLine.GetGeometryCount() - 1
                parts.Add(oLine.GetGeometryRef(k))
            Next
        Else
            parts.Add(oLine)
        End If
        For Each oPart As Geometry In parts
            For i As Integer = 0 To oPart.GetPointCount() - 2
                Dim x1 As Double = oPart.GetX(i), y1 As Double = oPart.GetY(i)
                Dim x2 As Double = oPart.GetX(i + 1), y2 As Double = oPart.GetY(i + 1)
                Dim dLen As Double = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1))
                If dLen <= 0 Then Continue For
                segs.Add(New Double() {x1, y1, x2, y2, dLen})
                starts.Add(dTotal)
                dTotal += dLen
                If dLen > 2 * dMin Then bRoom = True
            Next
        Next
        If Not bRoom Then Return result

        Dim iTries As Integer = 0
        While result.Count < iCount AndAlso iTries < iMaxTries
            iTries += 1
            Dim m As Double = oRandom.NextDouble() * dTotal
            Dim k As Integer = starts.BinarySearch(m)
            If k < 0 Then k = (Not k) - 1
            Dim s As Double() = segs(k)
            Dim t As Double = m - starts(k)
            If Math.Min(t, s(4) - t) < dMin Then Continue While
            result.Add(New Double() {s(0) + (s(2) - s(0)) * t / s(4), s(1) + (s(3) - s(1)) * t / s(4)})
        End While
        Return result
    End Function

    ''' <summary>
    ''' Fills the extent with a grid of points (cell centres or intersections, per sGridType).
    ''' The grid starts at the extent's lower-left corner; points beyond its far sides are left out.
    ''' </summary>
    Public Function CreatePointGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dCellSizeX As Double,
                                    ByVal dCellSizeY As Double, ByVal pExtent As Envelope,
                                    ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Dim dRowStep As Double = PointGridRowStep(sGridType, dCellSizeX, dCellSizeY)
        If dCellSizeX <= 0 OrElse dRowStep <= 0 Then Return Nothing
        Dim iCols As Integer = CInt(Math.Floor(pExtent.Width() / dCellSizeX + 0.000000001)) + 1
        Dim iRows As Integer = CInt(Math.Floor(pExtent.Height() / dRowStep + 0.000000001)) + 1
        Return WritePointGrid(sOutFName, sGridType, pExtent.MinX, pExtent.MinY, iCols, iRows, dCellSizeX, dCellSizeY, pRefSpatialRef, pExtent)
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows grid points from the lower-left origin.
    ''' </summary>
    Public Function CreatePointGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dLowerLeftX As Double,
                                    ByVal dLowerLeftY As Double, ByVal iNumColumns As Integer,
                                    ByVal iNumRows As Integer, ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
                                    ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Return WritePointGrid(sOutFName, sGridType, dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows, dCellSizeX, dCellSizeY, pRefSpatialRef, Nothing)
    End Function

    ''' <summary>
    ''' Distance between point rows: the wizard's grid types 69624 (one size for both directions) and
    ''' 69637 (triangular: rows dCellSizeX * sqrt(3) / 2 apart, every other row shifted half a
    ''' column, so each point is dCellSizeX from its six neighbours); otherwise dCellSizeY.
    ''' </summary>
    Private Function PointGridRowStep(ByVal sGridType As String, ByVal dCellSizeX As Double, ByVal dCellSizeY As Double) As Double
        If sGridType = StringDecoder.Decode(69624) Then Return dCellSizeX
        If sGridType = StringDecoder.Decode(69637) Then Return dCellSizeX * Math.Sqrt(3) / 2
        Return dCellSizeY
    End Function

    ''' <summary>
    ''' Writes the grid points with their 1-based COL and ROW. The first point sits on the origin, or
    ''' half a cell in from it for "CELL CENTRE" (the centres of the cells). With pClip, points
    ''' outside it are not written.
    ''' </summary>
    Private Function WritePointGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dX0 As Double, ByVal dY0 As Double,
                                    ByVal iNumColumns As Integer, ByVal iNumRows As Integer, ByVal dCellSizeX As Double,
                                    ByVal dCellSizeY As Double, ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference,
                                    ByVal pClip As Envelope) As DatasetHandle
        Dim dRowStep As Double = PointGridRowStep(sGridType, dCellSizeX, dCellSizeY)
        If dCellSizeX <= 0 OrElse dRowStep <= 0 OrElse iNumColumns <= 0 OrElse iNumRows <= 0 Then Return Nothing
        Dim bTriangular As Boolean = (sGridType = StringDecoder.Decode(69637))
        If String.Equals(Trim(sGridType), "CELL CENTRE", StringComparison.OrdinalIgnoreCase) Then
            dX0 += dCellSizeX / 2
            dY0 += dRowStep / 2
        End If

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, pRefSpatialRef)
        If hOut Is Nothing Then Return Nothing
        hOut.ActiveLayer.CreateField(New FieldDefn("COL", FieldType.OFTInteger), 1)
        hOut.ActiveLayer.CreateField(New FieldDefn("ROW", FieldType.OFTInteger), 1)
        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        Dim dEps As Double = Math.Min(dCellSizeX, dRowStep) * 0.000000001
        hOut.ActiveLayer.StartTransaction()
        For j As Integer = 0 To iNumRows - 1
            Dim y As Double = dY0 + j * dRowStep
            For i As Integer = 0 To iNumColumns - 1
                Dim x As Double = dX0 + i * dCellSizeX
                If bTriangular AndAlso j Mod 2 = 1 Then x += dCellSizeX / 2
                If pClip IsNot Nothing AndAlso (x > pClip.MaxX + dEps OrElse y > pClip.MaxY + dEps) Then Continue For
                Using f As New Feature(oDefn)
                    f.SetField(0, i + 1)
                    f.SetField(1, j + 1)
                    Using g As New Geometry(wkbGeometryType.wkbPoint)
                        g.AddPoint_2D(x, y)
                        f.SetGeometry(g)
                    End Using
                    hOut.ActiveLayer.CreateFeature(f)
                End Using
            Next
        Next
        hOut.ActiveLayer.CommitTransaction()
        Return hOut
    End Function

    ''' <summary>
    ''' Fills the extent with a grid of polygon cells of the type sGridType.
    ''' "HEXAGON": flat-topped hexagons dCellSizeX wide and dCellSizeY high, laid so that they cover
    ''' the extent, keeping those that overlap it; otherwise ("SQUARE") rectangles from the extent's
    ''' lower-left corner, as many as reach its far sides.
    ''' </summary>
    Public Function CreateVectorGrid(ByVal sOutFName As String, ByVal sGridType As String, ByVal dCellSizeX As Double,
                                     ByVal dCellSizeY As Double, ByVal pExtent As Envelope,
                                     ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        If dCellSizeX <= 0 OrElse dCellSizeY <= 0 Then Return Nothing
        If IsHexagonGrid(sGridType) Then
            ' Hexagon columns are 3/4 of a width apart and every other one is half a height higher:
            ' starting a quarter width left of and half a height below the extent covers its sides.
            Dim iCols As Integer = Math.Max(1, CInt(Math.Ceiling((pExtent.Width() + dCellSizeX / 4) / (0.75 * dCellSizeX) - 0.000000001)))
            Dim iRows As Integer = Math.Max(1, CInt(Math.Ceiling(pExtent.Height() / dCellSizeY + 0.5 - 0.000000001)))
            Return WriteVectorGrid(sOutFName, True, pExtent.MinX - dCellSizeX / 4, pExtent.MinY - dCellSizeY / 2,
                                   iCols, iRows, dCellSizeX, dCellSizeY, pRefSpatialRef, pExtent)
        End If
        Dim iNumColumns As Integer = Math.Max(1, CInt(Math.Ceiling(pExtent.Width() / dCellSizeX - 0.000000001)))
        Dim iNumRows As Integer = Math.Max(1, CInt(Math.Ceiling(pExtent.Height() / dCellSizeY - 0.000000001)))
        Return WriteVectorGrid(sOutFName, False, pExtent.MinX, pExtent.MinY, iNumColumns, iNumRows, dCellSizeX, dCellSizeY, pRefSpatialRef, Nothing)
    End Function

    ''' <summary>
    ''' Builds iNumColumns x iNumRows polygon cells from the lower-left origin.
    ''' The origin is the lower-left corner of the grid's bounding box for both grid types.
    ''' </summary>
    Public Function CreateVectorGrid(ByVal sOutFName As String, ByVal sGridType As String,
                                     ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double,
                                     ByVal iNumColumns As Integer, ByVal iNumRows As Integer,
                                     ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
                                     ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference) As DatasetHandle
        Return WriteVectorGrid(sOutFName, IsHexagonGrid(sGridType), dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows,
                               dCellSizeX, dCellSizeY, pRefSpatialRef, Nothing)
    End Function

    Private Function IsHexagonGrid(ByVal sGridType As String) As Boolean
        Return String.Equals(Trim(sGridType), "HEXAGON", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Writes the cells with their 1-based COL and ROW. Hexagon cell (i, j) is centred at
    ''' (x0 + w/2 + 3/4 w i, y0 + h/2 + h j), half a height higher in odd columns. With pClip, cells
    ''' that do not overlap its inside are not written.
    ''' </summary>
    Private Function WriteVectorGrid(ByVal sOutFName As String, ByVal bHexagon As Boolean, ByVal dX0 As Double, ByVal dY0 As Double,
                                     ByVal iNumColumns As Integer, ByVal iNumRows As Integer, ByVal dW As Double, ByVal dH As Double,
                                     ByVal pRefSpatialRef As OSGeo.OSR.SpatialReference, ByVal pClip As Envelope) As DatasetHandle
        If dW <= 0 OrElse dH <= 0 OrElse iNumColumns <= 0 OrElse iNumRows <= 0 Then Return Nothing
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, pRefSpatialRef)
        If hOut Is Nothing Then Return Nothing
        hOut.ActiveLayer.CreateField(New FieldDefn("COL", FieldType.OFTInteger), 1)
        hOut.ActiveLayer.CreateField(New FieldDefn("ROW", FieldType.OFTInteger), 1)
        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        Dim oClip As Geometry = Nothing
        If pClip IsNot Nothing Then oClip = GridCellPolygon({pClip.MinX, pClip.MaxX, pClip.MaxX, pClip.MinX}, {pClip.MinY, pClip.MinY, pClip.MaxY, pClip.MaxY})
        hOut.ActiveLayer.StartTransaction()
        For i As Integer = 0 To iNumColumns - 1
            For j As Integer = 0 To iNumRows - 1
                Dim oCell As Geometry
                If bHexagon Then
                    Dim cx As Double = dX0 + dW / 2 + 0.75 * dW * i
                    Dim cy As Double = dY0 + dH / 2 + dH * j + If(i Mod 2 = 1, dH / 2, 0)
                    oCell = GridCellPolygon({cx + dW / 2, cx + dW / 4, cx - dW / 4, cx - dW / 2, cx - dW / 4, cx + dW / 4},
                                            {cy, cy - dH / 2, cy - dH / 2, cy, cy + dH / 2, cy + dH / 2})
                Else
                    Dim x As Double = dX0 + dW * i, y As Double = dY0 + dH * j
                    oCell = GridCellPolygon({x, x, x + dW, x + dW}, {y, y + dH, y + dH, y})
                End If
                If oClip Is Nothing OrElse (oCell.Intersects(oClip) AndAlso Not oCell.Touches(oClip)) Then
                    Using f As New Feature(oDefn)
                        f.SetField(0, i + 1)
                        f.SetField(1, j + 1)
                        f.SetGeometry(oCell)
                        hOut.ActiveLayer.CreateFeature(f)
                    End Using
                End If
                oCell.Dispose()
            Next
        Next
        hOut.ActiveLayer.CommitTransaction()
        If oClip IsNot Nothing Then oClip.Dispose()
        Return hOut
    End Function

    ''' <summary>
    ''' A polygon with one ring through the given corners (closed by RingPolygon).
    ''' </summary>
    Private Function GridCellPolygon(ByVal xs As Double(), ByVal ys As Double()) As Geometry
        Return RingPolygon(xs.Select(Function(x, k) New Double() {x, ys(k)}).ToList())
    End Function

End Module
End Namespace
