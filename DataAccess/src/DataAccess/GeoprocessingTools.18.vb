Option Strict On

Imports OSGeo.OGR
Imports MelroDor.CommonConstants

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.18.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' A polygon of the input while the workers of this file reshape it: its feature (Nothing for a
    ''' gap made by the worker) and its current shape (Nothing once merged into another polygon).
    ''' </summary>
    Private Class ReshapedPolygon
        Friend Feature As Feature
        Friend Shape As Geometry
    End Class

    ''' <summary>
    ''' A run of the noded polygon boundaries between two nodes, with the polygon on its left and on
    ''' its right (indexes into the polygon list; -1 outside every polygon).
    ''' </summary>
    Private Class BoundaryArc
        Friend Points As List(Of Double())
        Friend Left As Integer
        Friend Right As Integer
    End Class

    ''' <summary>
    ''' Merges the selected polygons into a neighbour and writes the layer with every other polygon
    ''' (its attributes; a merged one gets the union of its shapes). sSelectionMethod picks them:
    ''' s_SELECT_BY_ATTRIBUTES those sExpression (an OGR attribute filter) selects,
    ''' s_AREA_SMALLEST_PERC / s_PERIM_SMALLEST_PERC the fraction dRatio (0..1] of the polygons with
    ''' the smallest area / perimeter (rounded up, so at least one). Each selected polygon, smallest
    ''' first, goes to the unselected polygon sharing a border with it that sEliminationMethod (any
    ''' case) names: s_LARGEST_AREA the largest area, s_LARGEST_PERIM the largest perimeter,
    ''' s_LARGEST_COMMON_BOR the longest shared border; neighbours with the same sJoinField value come
    ''' first when sJoinField is given. A selected polygon without such a neighbour is kept.
    ''' Nothing when the expression is refused. sOption (the entry passes "") is not used.
    ''' </summary>
    Public Function General_EliminateGapOrIsland(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                                 ByVal sSelectionMethod As String, ByVal sEliminationMethod As String,
                                                 ByVal sExpression As String, ByVal dRatio As Double,
                                                 ByVal sJoinField As String, ByVal sOption As String) As DatasetHandle
        Dim lyr As Layer = ogDSInVect.ActiveLayer
        Dim polys As List(Of ReshapedPolygon) = ReadPolygons(ogDSInVect)
        Dim selected As New List(Of ReshapedPolygon)
        If sSelectionMethod = s_SELECT_BY_ATTRIBUTES Then
            Dim fids As HashSet(Of Long)
            Try
                fids = StateCopyModule.FilteredFids(lyr, sExpression)
            Catch ex As ApplicationException
                GeneralConstants.WriteToLogFile(ERR_NOEXPRESSION & " " & ex.Message, "General_EliminateGapOrIsland", False)
                Return Nothing
            End Try
            selected = polys.Where(Function(p) fids.Contains(p.Feature.GetFID())).ToList()
        Else
            Dim Measure As Func(Of ReshapedPolygon, Double) = Function(p) p.Shape.Area()
            If sSelectionMethod = s_PERIM_SMALLEST_PERC Then Measure = Function(p) p.Shape.Boundary().Length()
            Dim n As Integer = CInt(Math.Ceiling(dRatio * polys.Count - 0.000000001))
            selected = polys.OrderBy(Measure).Take(n).ToList()
        End If

        Dim Score As Func(Of ReshapedPolygon, Double, Double) = Function(p, dBorder) dBorder
        If String.Equals(sEliminationMethod, s_LARGEST_AREA, StringComparison.OrdinalIgnoreCase) Then
            Score = Function(p, dBorder) p.Shape.Area()
        ElseIf String.Equals(sEliminationMethod, s_LARGEST_PERIM, StringComparison.OrdinalIgnoreCase) Then
            Score = Function(p, dBorder) p.Shape.Boundary().Length()
        End If
        Dim iJoin As Integer = If(String.IsNullOrWhiteSpace(sJoinField), -1, lyr.FindFieldIndex(sJoinField.Trim(), 1))
        MergeIntoNeighbours(polys.Except(selected).ToList(), selected, Score, iJoin)
        Return WritePolygons(ogDSInVect, sOutFName, polys)
    End Function

    ''' <summary>
    ''' Writes one line per pair of polygons that share a border (touching at a point only is not
    ''' sharing): the shared border as a multi-line, POLY_1 and POLY_2 (the sLinkField values of the
    ''' two polygons, or their feature ids without it; the first read first) and LENGTH (of the
    ''' border). sOption (the entry passes "") is not used.
    ''' </summary>
    Public Function General_PolygonAdjacency(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sLinkField As String, ByVal sOption As String) As DatasetHandle
        Dim polys As List(Of ReshapedPolygon) = ReadPolygons(ogDSInVect)
        Dim pairs As New Dictionary(Of Long, Geometry)
        For Each a As BoundaryArc In BuildArcs(polys, 0)
            If a.Left < 0 OrElse a.Right < 0 Then Continue For
            Dim iKey As Long = CLng(Math.Min(a.Left, a.Right)) * polys.Count + Math.Max(a.Left, a.Right)
            If Not pairs.ContainsKey(iKey) Then pairs(iKey) = New Geometry(wkbGeometryType.wkbMultiLineString)
            pairs(iKey).AddGeometryDirectly(DistanceSelectors.SmoothBZLine(a.Points, False, False))
        Next
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbMultiLineString, ogDSInVect.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        Dim iLink As Integer = AddLinkFields(hOut, ogDSInVect, sLinkField, "POLY_1", "POLY_2")
        hOut.ActiveLayer.CreateField(New FieldDefn("LENGTH", FieldType.OFTReal), 1)
        For Each pair As KeyValuePair(Of Long, Geometry) In pairs.OrderBy(Function(kv) kv.Key)
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                SetLink(o, 0, polys(CInt(pair.Key \ polys.Count)), iLink)
                SetLink(o, 1, polys(CInt(pair.Key Mod polys.Count)), iLink)
                o.SetField(2, pair.Value.Length())
                o.SetGeometry(pair.Value)
                hOut.ActiveLayer.CreateFeature(o)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Writes the polygon boundaries as lines, each stretch once: a line runs between the nodes where
    ''' boundaries meet and carries LEFT_POLY and RIGHT_POLY, the sLinkField values (or feature ids
    ''' without it) of the polygons on its left and right (empty outside). Vertices closer than
    ''' dFuzzy are joined first. With sLabelsFName a point layer of that name gets one label point
    ''' inside each polygon with its attributes (and POLY_ID, its feature id, without sLinkField).
    ''' Nothing when the labels cannot be written. sOption (the entry passes "") is not used.
    ''' </summary>
    Public Function General_PolygonToPolyline(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                              ByVal dFuzzy As Double, ByVal sLabelsFName As String,
                                              ByVal sLinkField As String, ByVal sOption As String) As DatasetHandle
        Dim lyr As Layer = ogDSInVect.ActiveLayer
        Dim polys As List(Of ReshapedPolygon) = ReadPolygons(ogDSInVect)
        If Not String.IsNullOrWhiteSpace(sLabelsFName) Then
            If DatasetHandle.OutputExists(sLabelsFName) Then
                GeneralConstants.WriteToLogFile(ERR_OUTDATASETEXIST & " " & sLabelsFName, "General_PolygonToPolyline", False)
                Return Nothing
            End If
            Dim hLab As DatasetHandle = DatasetHandle.CreateOutput(sLabelsFName, wkbGeometryType.wkbPoint, lyr.GetSpatialRef())
            If hLab Is Nothing Then Return Nothing
            hLab.CopyFields(ogDSInVect)
            Dim bId As Boolean = lyr.FindFieldIndex(If(sLinkField, "").Trim(), 1) < 0
            If bId Then hLab.ActiveLayer.CreateField(New FieldDefn("POLY_ID", FieldType.OFTInteger), 1)
            For Each p As ReshapedPolygon In polys
                Using o As New Feature(hLab.ActiveLayer.GetLayerDefn())
                    DatasetHandle.CopyAttributes(p.Feature, o)
                    If bId Then o.SetField("POLY_ID", CInt(p.Feature.GetFID()))
                    o.SetGeometry(p.Shape.PointOnSurface())
                    hLab.ActiveLayer.CreateFeature(o)
                End Using
            Next
            hLab.ActiveLayer.Dispose()
            hLab.Dataset.Dispose()
        End If
        Dim arcs As List(Of BoundaryArc) = BuildArcs(polys, dFuzzy)
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        Dim iLink As Integer = AddLinkFields(hOut, ogDSInVect, sLinkField, "LEFT_POLY", "RIGHT_POLY")
        For Each a As BoundaryArc In arcs
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                If a.Left >= 0 Then SetLink(o, 0, polys(a.Left), iLink)
                If a.Right >= 0 Then SetLink(o, 1, polys(a.Right), iLink)
                o.SetGeometry(DistanceSelectors.SmoothBZLine(a.Points, False, False))
                hOut.ActiveLayer.CreateFeature(o)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Closes the gaps between polygons: each area that the polygons enclose without covering it and
    ''' that borders two or more of them is merged into the one it shares the longest border with.
    ''' With bCleanPolygons the polygons are cleaned first: vertices closer than dFuzzy are joined and
    ''' where polygons overlap the one read first keeps the overlap. Attributes are kept. Nothing for
    ''' a layer that is not of polygons. sOutputText (the entry passes OUTPUTTEXT_P) is not used.
    ''' </summary>
    Public Function General_CleanGaps(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dFuzzy As Double, ByVal bCleanPolygons As Boolean,
                                      ByVal sOutputText As String) As DatasetHandle
        Dim eType As wkbGeometryType = Ogr.GT_Flatten(ogDSInVect.ActiveLayer.GetGeomType())
        If eType <> wkbGeometryType.wkbPolygon AndAlso eType <> wkbGeometryType.wkbMultiPolygon Then Return Nothing
        Dim polys As List(Of ReshapedPolygon) = ReadPolygons(ogDSInVect)
        If bCleanPolygons Then
            If dFuzzy > 0 Then SnapPolygonVertices(polys, dFuzzy)
            For i As Integer = 0 To polys.Count - 1
                polys(i).Shape = polys(i).Shape.Buffer(0)
                For j As Integer = 0 To i - 1
                    If polys(j).Shape IsNot Nothing AndAlso polys(i).Shape.Intersects(polys(j).Shape) Then
                        polys(i).Shape = polys(i).Shape.Difference(polys(j).Shape)
                    End If
                Next
                If polys(i).Shape.IsEmpty() Then polys(i).Shape = Nothing
            Next
        End If
        Dim all As New Geometry(wkbGeometryType.wkbMultiPolygon)
        For Each p As ReshapedPolygon In polys.Where(Function(q) q.Shape IsNot Nothing)
            For Each part As Geometry In DistanceSelectors.PolylineNodeTools.Polygons(p.Shape)
                all.AddGeometry(part)
            Next
        Next
        Dim gaps As New List(Of ReshapedPolygon)
        For Each part As Geometry In DistanceSelectors.PolylineNodeTools.Polygons(all.UnionCascaded())
            For k As Integer = 1 To part.GetGeometryCount() - 1
                Dim gap As New Geometry(wkbGeometryType.wkbPolygon)
                gap.AddGeometry(part.GetGeometryRef(k))
                Dim gapBoundary As Geometry = gap.Boundary()
                If polys.Where(Function(q) q.Shape IsNot Nothing AndAlso SharedBorder(gapBoundary, q.Shape) > 0).Take(2).Count() = 2 Then
                    gaps.Add(New ReshapedPolygon With {.Shape = gap})
                End If
            Next
        Next
        MergeIntoNeighbours(polys, gaps, Function(p, dBorder) dBorder, -1)
        Return WritePolygons(ogDSInVect, sOutFName, polys)
    End Function

    ''' <summary>
    ''' The features of the layer that have a polygon shape (their shape cloned), in reading order.
    ''' </summary>
    Private Function ReadPolygons(ByVal h As DatasetHandle) As List(Of ReshapedPolygon)
        Dim result As New List(Of ReshapedPolygon)
        h.ActiveLayer.ResetReading()
        Dim f As Feature = h.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() AndAlso g.GetDimension() = 2 Then
                result.Add(New ReshapedPolygon With {.Feature = f, .Shape = g.Clone()})
            Else
                f.Dispose()
            End If
            f = h.ActiveLayer.GetNextFeature()
        End While
        Return result
    End Function

    ''' <summary>
    ''' Writes the polygons that have a feature and a shape, with the input's fields and geometry type.
    ''' </summary>
    Private Function WritePolygons(ByVal h As DatasetHandle, ByVal sOutFName As String, ByVal polys As List(Of ReshapedPolygon)) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, h.ActiveLayer.GetGeomType(), h.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(h)
        For Each p As ReshapedPolygon In polys
            If p.Feature Is Nothing OrElse p.Shape Is Nothing Then Continue For
            FeatureGenerator.WriteGeneratedFeature(hOut, p.Shape, p.Feature)
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Merges each piece, smallest first, into the target sharing a border with it that scores
    ''' highest (Score gets the target and the shared border's length); with iJoin >= 0, targets with
    ''' the piece's value in that field come first. A merged piece loses its shape.
    ''' </summary>
    Private Sub MergeIntoNeighbours(ByVal targets As List(Of ReshapedPolygon), ByVal pieces As List(Of ReshapedPolygon),
                                    ByVal Score As Func(Of ReshapedPolygon, Double, Double), ByVal iJoin As Integer)
        For Each s As ReshapedPolygon In pieces.OrderBy(Function(p) p.Shape.Area()).ToList()
            Dim sBoundary As Geometry = s.Shape.Boundary()
            Dim best As ReshapedPolygon = Nothing
            Dim dBest As Double = 0
            Dim bBestSame As Boolean = False
            For Each t As ReshapedPolygon In targets
                If t.Shape Is Nothing Then Continue For
                Dim dBorder As Double = SharedBorder(sBoundary, t.Shape)
                If dBorder <= 0 Then Continue For
                Dim bSame As Boolean = iJoin >= 0 AndAlso s.Feature.GetFieldAsString(iJoin) = t.Feature.GetFieldAsString(iJoin)
                Dim d As Double = Score(t, dBorder)
                If best Is Nothing OrElse (bSame AndAlso Not bBestSame) OrElse (bSame = bBestSame AndAlso d > dBest) Then
                    best = t
                    dBest = d
                    bBestSame = bSame
                End If
            Next
            If best IsNot Nothing Then
                best.Shape = best.Shape.Union(s.Shape)
                s.Shape = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Length of the part of oBoundary that lies on the boundary of oShape (0 when it only touches it
    ''' at points or not at all).
    ''' </summary>
    Private Function SharedBorder(ByVal oBoundary As Geometry, ByVal oShape As Geometry) As Double
        Dim a As New OSGeo.OGR.Envelope(), b As New OSGeo.OGR.Envelope()
        oBoundary.GetEnvelope(a)
        oShape.GetEnvelope(b)
        If a.MinX > b.MaxX OrElse b.MinX > a.MaxX OrElse a.MinY > b.MaxY OrElse b.MinY > a.MaxY Then Return 0
        Dim oCommon As Geometry = oBoundary.Intersection(oShape.Boundary())
        Return If(oCommon Is Nothing, 0, oCommon.Length())
    End Function

    ''' <summary>
    ''' Moves every vertex onto the first vertex met before it that lies within dTol (vertices are
    ''' visited polygon by polygon, ring by ring).
    ''' </summary>
    Private Sub SnapPolygonVertices(ByVal polys As List(Of ReshapedPolygon), ByVal dTol As Double)
        Dim grid As New Dictionary(Of Long, List(Of Double()))
        Dim Cell As Func(Of Double, Long) = Function(v) CLng(Math.Floor(v / dTol))
        Dim Snap As Func(Of Double, Double, Double()) =
            Function(x, y)
                For i As Long = Cell(x) - 1 To Cell(x) + 1
                    For j As Long = Cell(y) - 1 To Cell(y) + 1
                        Dim found As List(Of Double()) = Nothing
                        If Not grid.TryGetValue((i << 32) Xor (j And &HFFFFFFFFL), found) Then Continue For
                        For Each q As Double() In found
                            If (q(0) - x) * (q(0) - x) + (q(1) - y) * (q(1) - y) <= dTol * dTol Then Return q
                        Next
                    Next
                Next
                Dim iKey As Long = (Cell(x) << 32) Xor (Cell(y) And &HFFFFFFFFL)
                If Not grid.ContainsKey(iKey) Then grid(iKey) = New List(Of Double())
                grid(iKey).Add(New Double() {x, y})
                Return New Double() {x, y}
            End Function
        For Each p As ReshapedPolygon In polys
            For Each part As Geometry In DistanceSelectors.PolylineNodeTools.Polygons(p.Shape)
                For r As Integer = 0 To part.GetGeometryCount() - 1
                    Dim ring As Geometry = part.GetGeometryRef(r)
                    For k As Integer = 0 To ring.GetPointCount() - 1
                        Dim q As Double() = Snap(ring.GetX(k), ring.GetY(k))
                        If ring.Is3D() <> 0 Then ring.SetPoint(k, q(0), q(1), ring.GetZ(k)) Else ring.SetPoint_2D(k, q(0), q(1))
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' The polygon boundaries cut at every node where they meet (vertices closer than dFuzzy joined
    ''' first), each stretch once with the polygons on its sides, joined into runs between nodes
    ''' where the side polygons change or more than two stretches meet. Where polygons overlap, the
    ''' one read first counts; a stretch with the same polygon on both sides is left out.
    ''' </summary>
    Private Function BuildArcs(ByVal polys As List(Of ReshapedPolygon), ByVal dFuzzy As Double) As List(Of BoundaryArc)
        Dim arcs As New List(Of BoundaryArc)
        If dFuzzy > 0 Then SnapPolygonVertices(polys, dFuzzy)
        Dim lines As New Geometry(wkbGeometryType.wkbMultiLineString)
        For Each p As ReshapedPolygon In polys
            For Each part As Geometry In DistanceSelectors.PolylineNodeTools.Polygons(p.Shape)
                For r As Integer = 0 To part.GetGeometryCount() - 1
                    Dim ring As Geometry = Ogr.ForceToLineString(part.GetGeometryRef(r).Clone())
                    ring.FlattenTo2D()
                    lines.AddGeometryDirectly(ring)
                Next
            Next
        Next
        If lines.GetGeometryCount() = 0 Then Return arcs
        ' A union with one of its own points nodes the lines and merges the stretches they share.
        Dim oFirst As New Geometry(wkbGeometryType.wkbPoint)
        oFirst.AddPoint_2D(lines.GetGeometryRef(0).GetX(0), lines.GetGeometryRef(0).GetY(0))
        Dim noded As Geometry = lines.Union(oFirst)
        Dim envelopes As List(Of OSGeo.OGR.Envelope) = polys.Select(Function(p)
                                                               Dim e As New OSGeo.OGR.Envelope()
                                                               p.Shape.GetEnvelope(e)
                                                               Return e
                                                           End Function).ToList()
        Dim PolygonAt As Func(Of Double, Double, Integer) =
            Function(x, y)
                Dim pt As New Geometry(wkbGeometryType.wkbPoint)
                pt.AddPoint_2D(x, y)
                For i As Integer = 0 To polys.Count - 1
                    Dim e As OSGeo.OGR.Envelope = envelopes(i)
                    If x >= e.MinX AndAlso x <= e.MaxX AndAlso y >= e.MinY AndAlso y <= e.MaxY AndAlso polys(i).Shape.Contains(pt) Then Return i
                Next
                Return -1
            End Function
        Dim edges As New List(Of Geometry)
        If noded.GetGeometryCount() = 0 Then edges.Add(noded)
        For i As Integer = 0 To noded.GetGeometryCount() - 1
            edges.Add(noded.GetGeometryRef(i))
        Next
        For Each e As Geometry In edges
            If e.GetDimension() <> 1 OrElse e.GetPointCount() < 2 Then Continue For
            Dim pts As New List(Of Double())
            For k As Integer = 0 To e.GetPointCount() - 1
                pts.Add(New Double() {e.GetX(k), e.GetY(k)})
            Next
            ' The sides are looked up just off the middle of the longest segment.
            Dim m As Integer = Enumerable.Range(0, pts.Count - 1).OrderByDescending(Function(k) Math.Sqrt((pts(k + 1)(0) - pts(k)(0)) ^ 2 + (pts(k + 1)(1) - pts(k)(1)) ^ 2)).First()
            Dim dx As Double = pts(m + 1)(0) - pts(m)(0), dy As Double = pts(m + 1)(1) - pts(m)(1)
            Dim mx As Double = pts(m)(0) + dx / 2, my As Double = pts(m)(1) + dy / 2
            Dim a As New BoundaryArc With {.Points = pts, .Left = PolygonAt(mx - dy * 0.0001, my + dx * 0.0001),
                                     .Right = PolygonAt(mx + dy * 0.0001, my - dx * 0.0001)}
            If a.Left <> a.Right Then arcs.Add(a)
        Next
        Return JoinArcs(arcs)
    End Function

    ''' <summary>
    ''' Joins arcs end to end through nodes where exactly two arcs meet with the same polygons on the
    ''' same sides, reversing an arc where needed.
    ''' </summary>
    Private Function JoinArcs(ByVal arcs As List(Of BoundaryArc)) As List(Of BoundaryArc)
        Dim Key As Func(Of Double(), String) = Function(p) p(0).ToString("R") & " " & p(1).ToString("R")
        Dim ends As New Dictionary(Of String, List(Of BoundaryArc))
        For Each a As BoundaryArc In arcs
            For Each sKey As String In {Key(a.Points(0)), Key(a.Points(a.Points.Count - 1))}
                If Not ends.ContainsKey(sKey) Then ends(sKey) = New List(Of BoundaryArc)
                ends(sKey).Add(a)
            Next
        Next
        Dim done As New HashSet(Of BoundaryArc)
        Dim result As New List(Of BoundaryArc)
        For Each a As BoundaryArc In arcs
            If Not done.Add(a) Then Continue For
            Dim joined As New BoundaryArc With {.Points = New List(Of Double())(a.Points), .Left = a.Left, .Right = a.Right}
            For Each bForward As Boolean In {True, False}
                Dim cur As BoundaryArc = a
                Do
                    Dim sNode As String = Key(If(bForward, joined.Points(joined.Points.Count - 1), joined.Points(0)))
                    If ends(sNode).Count <> 2 Then Exit Do
                    Dim nxt As BoundaryArc = ends(sNode).FirstOrDefault(Function(o) o IsNot cur)
                    If nxt Is Nothing OrElse done.Contains(nxt) Then Exit Do
                    Dim pts As New List(Of Double())(nxt.Points)
                    ' Walking on, the next arc must leave the node with the same polygons on each side.
                    If (Key(pts(0)) = sNode) = bForward AndAlso nxt.Left = a.Left AndAlso nxt.Right = a.Right Then
                    ElseIf (Key(pts(0)) = sNode) <> bForward AndAlso nxt.Left = a.Right AndAlso nxt.Right = a.Left Then
                        pts.Reverse()
                    Else
                        Exit Do
                    End If
                    If bForward Then joined.Points.AddRange(pts.Skip(1)) Else joined.Points.InsertRange(0, pts.Take(pts.Count - 1))
                    done.Add(nxt)
                    cur = nxt
                Loop
            Next
            result.Add(joined)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds the two fields that name polygons: of the type of sLinkField when it is a field of the
    ''' input (its index is returned), otherwise integers for feature ids (-1 is returned).
    ''' </summary>
    Private Function AddLinkFields(ByVal hOut As DatasetHandle, ByVal hIn As DatasetHandle, ByVal sLinkField As String,
                                   ByVal sName1 As String, ByVal sName2 As String) As Integer
        Dim iLink As Integer = hIn.ActiveLayer.FindFieldIndex(If(sLinkField, "").Trim(), 1)
        For Each sName As String In {sName1, sName2}
            Dim oField As New FieldDefn(sName, FieldType.OFTInteger)
            If iLink >= 0 Then
                Dim oSource As FieldDefn = hIn.ActiveLayer.GetLayerDefn().GetFieldDefn(iLink)
                oField = New FieldDefn(sName, oSource.GetFieldType())
                oField.SetWidth(oSource.GetWidth())
                oField.SetPrecision(oSource.GetPrecision())
            End If
            hOut.ActiveLayer.CreateField(oField, 1)
        Next
        Return iLink
    End Function

    Private Sub SetLink(ByVal o As Feature, ByVal iField As Integer, ByVal p As ReshapedPolygon, ByVal iLink As Integer)
        If iLink < 0 Then
            o.SetField(iField, CInt(p.Feature.GetFID()))
        ElseIf p.Feature.IsFieldSetAndNotNull(iLink) Then
            o.SetField(iField, p.Feature.GetFieldAsString(iLink))
        End If
    End Sub

End Module
End Namespace
