Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.19.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Cleans polygon topology: vertices within dFuzzy of a vertex met earlier are moved onto it,
    ''' each polygon is made valid, and overlaps are resolved in the order of sSortField (ascending;
    ''' input order when the field is blank or unknown): a polygon keeps its whole area and every
    ''' later one loses what it shares with it. What a polygon lost is written, with its attributes,
    ''' to sOverlapsName (when given; like the output, it may not exist yet); a polygon left with no
    ''' area is written there only. Attributes are copied.
    ''' </summary>
    Public Function CleanPolygonsV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal dFuzzy As Double, ByVal sOverlapsName As String, ByVal sSortField As String,
                                    ByVal sCaption As String) As DatasetHandle
        Dim bOverlaps As Boolean = Not String.IsNullOrWhiteSpace(sOverlapsName)
        If bOverlaps AndAlso DatasetHandle.OutputExists(sOverlapsName) Then Return Nothing
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim feats As New List(Of Feature)
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() Is Nothing Then f.Dispose() Else feats.Add(f)
            f = oLayer.GetNextFeature()
        End While
        Dim iSort As Integer = If(String.IsNullOrWhiteSpace(sSortField), -1, oLayer.GetLayerDefn().GetFieldIndex(sSortField))
        If iSort >= 0 Then
            Select Case oLayer.GetLayerDefn().GetFieldDefn(iSort).GetFieldType()
                Case FieldType.OFTInteger, FieldType.OFTInteger64, FieldType.OFTReal
                    feats = feats.OrderBy(Function(x) x.GetFieldAsDouble(iSort)).ToList()
                Case Else
                    feats = feats.OrderBy(Function(x) x.GetFieldAsString(iSort), StringComparer.Ordinal).ToList()
            End Select
        End If
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oLayer.GetGeomType(), oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDataset)
        Dim hOver As DatasetHandle = Nothing
        If bOverlaps Then
            hOver = DatasetHandle.CreateOutput(sOverlapsName, wkbGeometryType.wkbMultiPolygon, oLayer.GetSpatialRef())
            If hOver Is Nothing Then Return Nothing
            hOver.CopyFields(pInDataset)
        End If
        Dim grid As New Dictionary(Of (Long, Long), List(Of Double()))
        Dim kept As New List(Of Geometry)
        Dim keptEnv As New List(Of OSGeo.OGR.Envelope)
        For Each f In feats
            Dim oParts As New Geometry(wkbGeometryType.wkbMultiPolygon)
            PolygonTools.CollectPolygons(oParts, f.GetGeometryRef())
            Dim oSnapped As New Geometry(wkbGeometryType.wkbMultiPolygon)
            For i As Integer = 0 To oParts.GetGeometryCount() - 1
                Dim oPoly As New Geometry(wkbGeometryType.wkbPolygon)
                For r As Integer = 0 To oParts.GetGeometryRef(i).GetGeometryCount() - 1
                    Dim pts As List(Of Double()) = DistanceSelectors.SmoothBZParts(oParts.GetGeometryRef(i).GetGeometryRef(r))(0)
                    If dFuzzy > 0 Then SnapVerticesInGrid(pts, grid, dFuzzy)
                    oPoly.AddGeometryDirectly(DistanceSelectors.SmoothBZLine(pts, False, False, wkbGeometryType.wkbLinearRing))
                Next
                oSnapped.AddGeometryDirectly(oPoly)
            Next
            Dim oValid As New Geometry(wkbGeometryType.wkbMultiPolygon)
            PolygonTools.CollectPolygons(oValid, oSnapped.MakeValid())
            Dim oRest As Geometry = oValid
            Dim oEnv As New OSGeo.OGR.Envelope()
            oValid.GetEnvelope(oEnv)
            For k As Integer = 0 To kept.Count - 1
                If EnvelopesTouch(oEnv, keptEnv(k)) AndAlso oRest.Intersects(kept(k)) AndAlso Not oRest.Touches(kept(k)) Then oRest = oRest.Difference(kept(k))
            Next
            Dim oKept As New Geometry(wkbGeometryType.wkbMultiPolygon)
            PolygonTools.CollectPolygons(oKept, oRest)
            If bOverlaps AndAlso oKept.Area() < oValid.Area() Then
                Dim oLost As New Geometry(wkbGeometryType.wkbMultiPolygon)
                PolygonTools.CollectPolygons(oLost, oValid.Difference(oKept))
                If oLost.GetGeometryCount() > 0 Then WritePolygon(hOver, f, oLost)
            End If
            If oKept.GetGeometryCount() > 0 Then
                kept.Add(oKept)
                keptEnv.Add(New OSGeo.OGR.Envelope())
                oKept.GetEnvelope(keptEnv(keptEnv.Count - 1))
                WritePolygon(hOut, f, oKept)
            End If
            f.Dispose()
        Next
        If hOver IsNot Nothing Then
            hOver.ActiveLayer.Dispose()
            hOver.Dataset.Dispose()
        End If
        Return hOut
    End Function

    ''' <summary>
    ''' Builds polygons from arcs: vertices within dFuzzy of a vertex met earlier are moved onto it
    ''' (closing small gaps at the nodes), the arcs are noded where they cross (bNodeArcs, which the
    ''' entry passes True) and every enclosed face becomes a polygon. With pLabelDataset, the output
    ''' gets its fields, and each polygon the attributes of the first label point inside it (or of
    ''' the first label polygon holding a point of it).
    ''' </summary>
    Public Function ConstructPolygons2(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dFuzzy As Double, ByVal pLabelDataset As DatasetHandle,
                                       ByVal bNodeArcs As Boolean, ByVal sCaption As String) As DatasetHandle
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim grid As New Dictionary(Of (Long, Long), List(Of Double()))
        Dim oArcs As New Geometry(wkbGeometryType.wkbMultiLineString)
        PolygonTools.EachFeature(oLayer,
            Sub(fArc As Feature, g As Geometry)
                For Each pts As List(Of Double()) In DistanceSelectors.SmoothBZParts(g)
                    If dFuzzy > 0 Then SnapVerticesInGrid(pts, grid, dFuzzy)
                    If pts.Count > 1 Then oArcs.AddGeometryDirectly(DistanceSelectors.SmoothBZLine(pts, False, False))
                Next
            End Sub)
        If oArcs.GetGeometryCount() = 0 Then Return Nothing
        If bNodeArcs Then
            Using oStart As New Geometry(wkbGeometryType.wkbPoint)
                oStart.AddPoint_2D(oArcs.GetGeometryRef(0).GetX(0), oArcs.GetGeometryRef(0).GetY(0))
                oArcs = oArcs.Union(oStart)
            End Using
        End If
        Dim oFaces As New Geometry(wkbGeometryType.wkbMultiPolygon)
        PolygonTools.CollectPolygons(oFaces, oArcs.Polygonize())
        Dim labels As New List(Of Feature), labelEnv As New List(Of OSGeo.OGR.Envelope)
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        If pLabelDataset IsNot Nothing Then
            hOut.CopyFields(pLabelDataset)
            pLabelDataset.ActiveLayer.ResetReading()
            Dim f As Feature = pLabelDataset.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                If f.GetGeometryRef() Is Nothing Then
                    f.Dispose()
                Else
                    labels.Add(f)
                    labelEnv.Add(New OSGeo.OGR.Envelope())
                    f.GetGeometryRef().GetEnvelope(labelEnv(labelEnv.Count - 1))
                End If
                f = pLabelDataset.ActiveLayer.GetNextFeature()
            End While
        End If
        For i As Integer = 0 To oFaces.GetGeometryCount() - 1
            Dim oFace As Geometry = oFaces.GetGeometryRef(i)
            If oFace.Area() <= 0 Then Continue For
            Dim oEnv As New OSGeo.OGR.Envelope()
            oFace.GetEnvelope(oEnv)
            Using fOut As New Feature(hOut.ActiveLayer.GetLayerDefn()), oInner As Geometry = oFace.PointOnSurface()
                fOut.SetGeometry(oFace)
                For k As Integer = 0 To labels.Count - 1
                    Dim g As Geometry = labels(k).GetGeometryRef()
                    If Not EnvelopesTouch(oEnv, labelEnv(k)) Then Continue For
                    If If(g.GetDimension() = 0, oFace.Contains(g), g.Contains(oInner)) Then
                        DatasetHandle.CopyAttributes(labels(k), fOut)
                        Exit For
                    End If
                Next
                hOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        For Each l As Feature In labels
            l.Dispose()
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Builds the centerlines of the polygons within the width range: sOption "1" (the wizard's
    ''' inside) the skeleton of each polygon, one feature with its attributes; "2" (outside) the
    ''' lines midway between the polygons.
    ''' </summary>
    Public Function CreateCenterlines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dMaxWidth As Double, ByVal dMinWidth As Double, ByVal sOption As String) As DatasetHandle
        Return PolygonTools.Centerlines(pInDataset, sOutFName, dMaxWidth, dMinWidth, sOption = "2", False)
    End Function

    ''' <summary>
    ''' Merges polygons lying within dDistance of each other (see PolygonTools.AggregatePolygonV3).
    ''' </summary>
    Public Function AggregatePolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dDistance As Double, ByVal dMaxArea As Double) As DatasetHandle
        Return PolygonTools.AggregatePolygonV3(pInDataset, sOutFName, dDistance, dMaxArea)
    End Function

    ''' <summary>
    ''' Builds one concave hull around all features (points, vertices of lines and polygons, their
    ''' segments cut to dDistance): the Delaunay triangulation of the vertices, eroded from outside
    ''' by removing the triangle behind a hull edge longer than dDistance (longest first) while its
    ''' third vertex is not yet on the hull, so the hull stays one simple polygon; polygons of the
    ''' input are joined to it. A distance of 0 or less takes the longest edge that the shortest
    ''' tree linking all the vertices needs. Fewer than three vertices not in a line give no hull.
    ''' </summary>
    Public Function CreateConcaveHull(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dDistance As Double) As DatasetHandle
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim oSites As New Geometry(wkbGeometryType.wkbMultiPoint), oPolys As New Geometry(wkbGeometryType.wkbMultiPolygon)
        Dim dCut As Double = dDistance
        PolygonTools.EachFeature(oLayer,
            Sub(f As Feature, g As Geometry)
                If dCut > 0 Then g.Segmentize(dCut)
                PolygonTools.CollectPolygons(oPolys, g)
                PolygonTools.CollectVertices(oSites, g)
            End Sub)
        If oSites.GetGeometryCount() < 3 Then Return Nothing
        Dim oTin As Geometry = oSites.DelaunayTriangulation(0, 0)
        If oTin Is Nothing OrElse oTin.GetGeometryCount() = 0 Then Return Nothing
        ' Triangles as vertex indices, and the triangles on each edge.
        Dim index As New Dictionary(Of (Double, Double), Integer), xy As New List(Of Double())
        Dim tris As New List(Of Integer())
        Dim edgeTris As New Dictionary(Of (Integer, Integer), List(Of Integer))
        For t As Integer = 0 To oTin.GetGeometryCount() - 1
            Dim oRing As Geometry = oTin.GetGeometryRef(t).GetGeometryRef(0)
            Dim v(2) As Integer
            For k As Integer = 0 To 2
                Dim key As (Double, Double) = (oRing.GetX(k), oRing.GetY(k))
                If Not index.TryGetValue(key, v(k)) Then
                    v(k) = xy.Count
                    index(key) = v(k)
                    xy.Add({key.Item1, key.Item2})
                End If
            Next
            tris.Add(v)
            For k As Integer = 0 To 2
                Dim e As (Integer, Integer) = HullEdge(v(k), v((k + 1) Mod 3))
                If Not edgeTris.ContainsKey(e) Then edgeTris(e) = New List(Of Integer)
                edgeTris(e).Add(t)
            Next
        Next
        Dim Length As Func(Of (Integer, Integer), Double) =
            Function(e) Math.Sqrt((xy(e.Item1)(0) - xy(e.Item2)(0)) ^ 2 + (xy(e.Item1)(1) - xy(e.Item2)(1)) ^ 2)
        If dDistance <= 0 Then
            ' Kruskal over the triangulation's edges: the last edge that joins two groups.
            Dim root(xy.Count - 1) As Integer
            For i As Integer = 0 To root.Length - 1
                root(i) = i
            Next
            For Each e As (Integer, Integer) In edgeTris.Keys.OrderBy(Length)
                Dim a As Integer = ClusterRoot(root, e.Item1), b As Integer = ClusterRoot(root, e.Item2)
                If a = b Then Continue For
                root(a) = b
                dDistance = Length(e)
            Next
        End If
        Dim alive(tris.Count - 1) As Boolean, onHull(xy.Count - 1) As Boolean
        Dim queue As New List(Of (Integer, Integer))
        For Each kv As KeyValuePair(Of (Integer, Integer), List(Of Integer)) In edgeTris
            If kv.Value.Count <> 1 Then Continue For
            onHull(kv.Key.Item1) = True
            onHull(kv.Key.Item2) = True
            If Length(kv.Key) > dDistance Then queue.Add(kv.Key)
        Next
        For t As Integer = 0 To tris.Count - 1
            alive(t) = True
        Next
        While queue.Count > 0
            Dim iLongest As Integer = 0
            For i As Integer = 1 To queue.Count - 1
                If Length(queue(i)) > Length(queue(iLongest)) Then iLongest = i
            Next
            Dim e As (Integer, Integer) = queue(iLongest)
            queue.RemoveAt(iLongest)
            Dim live As List(Of Integer) = edgeTris(e).Where(Function(x) alive(x)).ToList()
            If live.Count <> 1 Then Continue While
            Dim vThird As Integer = tris(live(0)).First(Function(x) x <> e.Item1 AndAlso x <> e.Item2)
            If onHull(vThird) Then Continue While
            alive(live(0)) = False
            onHull(vThird) = True
            For Each eNew As (Integer, Integer) In {HullEdge(e.Item1, vThird), HullEdge(e.Item2, vThird)}
                If Length(eNew) > dDistance Then queue.Add(eNew)
            Next
        End While
        Dim oKept As New Geometry(wkbGeometryType.wkbMultiPolygon)
        For t As Integer = 0 To tris.Count - 1
            If alive(t) Then oKept.AddGeometry(oTin.GetGeometryRef(t))
        Next
        Dim oHull As Geometry = oKept.UnionCascaded()
        If oPolys.GetGeometryCount() > 0 Then oHull = oHull.Union(oPolys.UnionCascaded())
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        Using fOut As New Feature(hOut.ActiveLayer.GetLayerDefn())
            fOut.SetGeometry(oHull)
            hOut.ActiveLayer.CreateFeature(fOut)
        End Using
        Return hOut
    End Function

    ''' <summary>
    ''' Densifies the polygon boundaries with dTolerance (see PolygonTools.DensifyPolygonsV3); the
    ''' entry passes False.
    ''' </summary>
    Public Function DensifyPolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Return PolygonTools.DensifyPolygonsV3(pInDataset, sOutFName, dTolerance, bGeneralize)
    End Function

    ''' <summary>
    ''' Generalizes the polygon boundaries with dTolerance (see PolygonTools.DensifyPolygonsV3); the
    ''' entry passes True.
    ''' </summary>
    Public Function GeneralizePolygons(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Return PolygonTools.DensifyPolygonsV3(pInDataset, sOutFName, dTolerance, bGeneralize)
    End Function

    ''' <summary>True when the two envelopes overlap or touch.</summary>
    Private Function EnvelopesTouch(ByVal a As OSGeo.OGR.Envelope, ByVal b As OSGeo.OGR.Envelope) As Boolean
        Return a.MinX <= b.MaxX AndAlso b.MinX <= a.MaxX AndAlso a.MinY <= b.MaxY AndAlso b.MinY <= a.MaxY
    End Function

    Private Function HullEdge(ByVal a As Integer, ByVal b As Integer) As (Integer, Integer)
        Return (Math.Min(a, b), Math.Max(a, b))
    End Function

    ''' <summary>
    ''' Moves each vertex {x, y, ...} within dFuzzy of a vertex kept earlier (in grid, cells of
    ''' dFuzzy) onto the nearest such vertex; a vertex with none near is kept for the later ones.
    ''' </summary>
    Private Sub SnapVerticesInGrid(ByVal pts As List(Of Double()), ByVal grid As Dictionary(Of (Long, Long), List(Of Double())), ByVal dFuzzy As Double)
        For k As Integer = 0 To pts.Count - 1
            Dim p As Double() = pts(k)
            Dim i As Long = CLng(Math.Floor(p(0) / dFuzzy)), j As Long = CLng(Math.Floor(p(1) / dFuzzy))
            Dim best As Double() = Nothing, dBest As Double = dFuzzy
            For di As Long = -1 To 1
                For dj As Long = -1 To 1
                    Dim cell As List(Of Double()) = Nothing
                    If Not grid.TryGetValue((i + di, j + dj), cell) Then Continue For
                    For Each q As Double() In cell
                        Dim d As Double = Math.Sqrt((p(0) - q(0)) ^ 2 + (p(1) - q(1)) ^ 2)
                        If d <= dBest Then
                            dBest = d
                            best = q
                        End If
                    Next
                Next
            Next
            If best IsNot Nothing Then
                pts(k) = best
            Else
                If Not grid.ContainsKey((i, j)) Then grid((i, j)) = New List(Of Double())
                grid((i, j)).Add(p)
            End If
        Next
    End Sub

    Private Sub WritePolygon(ByVal hOut As DatasetHandle, ByVal fFrom As Feature, ByVal oParts As Geometry)
        FeatureGenerator.WriteGeneratedFeature(hOut, If(oParts.GetGeometryCount() = 1, oParts.GetGeometryRef(0), oParts), fFrom)
    End Sub

End Module
End Namespace
