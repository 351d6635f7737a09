Option Strict On

Imports OSGeo.OGR

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.19.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Builds the centerline of each polygon part within the width range: the inside skeleton as
    ''' CreateCenterlines draws it, one output feature (with the polygon's attributes) per part of a
    ''' multipart polygon (the wizard's "split multi-part polygons into parts").
    ''' </summary>
    Public Function PolygonToCenterlineV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dMaxWidth As Double, ByVal dMinWidth As Double) As DatasetHandle
        Return Centerlines(pInDataset, sOutFName, dMaxWidth, dMinWidth, False, True)
    End Function

    ''' <summary>
    ''' Merges polygons lying within dDistance of each other: the polygons grown by half the
    ''' distance, joined and shrunk back (so gaps and bays narrower than dDistance close), joined
    ''' with the polygons themselves. Each merged polygon is one output feature; a hole of it no
    ''' larger than dMaxArea hectares (map units taken as metres unless the SRS says otherwise) is
    ''' filled. A distance of 0 or less merges only polygons that touch or overlap.
    ''' </summary>
    Public Function AggregatePolygonV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                       ByVal dDistance As Double, ByVal dMaxArea As Double) As DatasetHandle
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim oSrs As OSGeo.OSR.SpatialReference = oLayer.GetSpatialRef()
        Dim oAll As New Geometry(wkbGeometryType.wkbMultiPolygon), oGrown As New Geometry(wkbGeometryType.wkbMultiPolygon)
        EachFeature(oLayer,
            Sub(f As Feature, g As Geometry)
                CollectPolygons(oAll, g)
                If dDistance > 0 Then CollectPolygons(oGrown, g.Buffer(dDistance / 2, 8))
            End Sub)
        Dim oMerged As New Geometry(wkbGeometryType.wkbMultiPolygon)
        If oAll.GetGeometryCount() > 0 Then
            Dim oUnion As Geometry = oAll.UnionCascaded()
            If dDistance > 0 Then oUnion = oGrown.UnionCascaded().Buffer(-dDistance / 2, 8).Union(oUnion).SimplifyPreserveTopology(dDistance / 1000)
            CollectPolygons(oMerged, oUnion)
        End If
        Dim dHoleArea As Double = dMaxArea * 10000
        If oSrs IsNot Nothing AndAlso oSrs.IsProjected() <> 0 Then dHoleArea /= oSrs.GetLinearUnits() ^ 2
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, oSrs)
        If hOut Is Nothing Then Return Nothing
        For i As Integer = 0 To oMerged.GetGeometryCount() - 1
            Dim oPart As Geometry = oMerged.GetGeometryRef(i)
            Using oPoly As New Geometry(wkbGeometryType.wkbPolygon), fOut As New Feature(hOut.ActiveLayer.GetLayerDefn())
                For r As Integer = 0 To oPart.GetGeometryCount() - 1
                    If r = 0 OrElse oPart.GetGeometryRef(r).Area() > dHoleArea Then oPoly.AddGeometry(oPart.GetGeometryRef(r))
                Next
                fOut.SetGeometry(oPoly)
                hOut.ActiveLayer.CreateFeature(fOut)
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Densifies (bGeneralize False: extra vertices so that no segment is longer than dTolerance)
    ''' or generalizes (True: Douglas-Peucker, no vertex further than dTolerance from the simplified
    ''' ring) every ring of the polygons, Z and M kept or interpolated, attributes copied. A ring
    ''' generalized below a triangle keeps its vertices when it is an outer ring and goes when it is
    ''' a hole. A tolerance of 0 or less leaves the polygons as they are.
    ''' </summary>
    Public Function DensifyPolygonsV3(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(pInDataset, sOutFName, pInDataset.ActiveLayer.GetGeomType(), pInDataset.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) DensifyPolygon(g, dTolerance, bGeneralize))
    End Function

    Private Function DensifyPolygon(ByVal g As Geometry, ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As Geometry
        Dim o As New Geometry(g.GetGeometryType())
        If g.GetGeometryCount() > 0 AndAlso g.GetGeometryRef(0).GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                o.AddGeometryDirectly(DensifyPolygon(g.GetGeometryRef(i), dTolerance, bGeneralize))
            Next
            Return o
        End If
        For i As Integer = 0 To g.GetGeometryCount() - 1
            Dim pts As List(Of Double()) = DistanceSelectors.SmoothBZParts(g.GetGeometryRef(i))(0)
            Dim res As List(Of Double()) = If(bGeneralize, DistanceSelectors.SmoothBZGeneralize(pts, dTolerance),
                                              DistanceSelectors.SmoothBZDensify(pts, dTolerance))
            If res.Count < 4 Then
                If i > 0 Then Continue For
                res = pts
            End If
            o.AddGeometryDirectly(DistanceSelectors.SmoothBZLine(res, g.Is3D() <> 0, g.IsMeasured() <> 0, wkbGeometryType.wkbLinearRing))
        Next
        Return o
    End Function

    ''' <summary>Calls fnEach with every feature of oLayer that has a geometry, and a 2D copy of that.</summary>
    Friend Sub EachFeature(ByVal oLayer As Layer, ByVal fnEach As Action(Of Feature, Geometry))
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing Then
                Dim g As Geometry = f.GetGeometryRef().Clone()
                g.FlattenTo2D()
                fnEach(f, g)
            End If
            f.Dispose()
            f = oLayer.GetNextFeature()
        End While
    End Sub

    ''' <summary>Adds every vertex of g to the multipoint oTarget, in 2D.</summary>
    Friend Sub CollectVertices(ByVal oTarget As Geometry, ByVal g As Geometry)
        For Each part As List(Of Double()) In DistanceSelectors.SmoothBZParts(g)
            For Each p As Double() In part
                Using oPt As New Geometry(wkbGeometryType.wkbPoint)
                    oPt.AddPoint_2D(p(0), p(1))
                    oTarget.AddGeometry(oPt)
                End Using
            Next
        Next
    End Sub

    ''' <summary>Adds the polygons of g (a polygon, multipolygon or collection) to the multipolygon oTarget.</summary>
    Friend Sub CollectPolygons(ByVal oTarget As Geometry, ByVal g As Geometry)
        Select Case CInt(g.GetGeometryType()) And &HFF
            Case wkbGeometryType.wkbPolygon
                If Not g.IsEmpty() Then oTarget.AddGeometry(g)
            Case wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbGeometryCollection
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    CollectPolygons(oTarget, g.GetGeometryRef(i))
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Centerlines written as multilines: inside each polygon (bOutside False; one feature per
    ''' polygon, or per part with bParts, with its attributes), or in the space between the polygons
    ''' within their convex hull (bOutside True; one feature per line, no attributes). Only stretches
    ''' where the polygon (or the gap) is between dMinWidth and dMaxWidth wide are drawn; a width of
    ''' 0 or less sets no limit.
    ''' </summary>
    Friend Function Centerlines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String, ByVal dMaxWidth As Double,
                                ByVal dMinWidth As Double, ByVal bOutside As Boolean, ByVal bParts As Boolean) As DatasetHandle
        If dMaxWidth <= 0 Then dMaxWidth = Double.MaxValue
        If dMinWidth <= 0 Then dMinWidth = 0
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbMultiLineString, oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        If Not bOutside Then hOut.CopyFields(pInDataset)
        Dim oAll As New Geometry(wkbGeometryType.wkbMultiPolygon)
        EachFeature(oLayer,
            Sub(f As Feature, g As Geometry)
                Dim oParts As New Geometry(wkbGeometryType.wkbMultiPolygon)
                CollectPolygons(If(bOutside, oAll, oParts), g)
                Dim shapes As New List(Of Geometry)
                If bParts Then
                    For i As Integer = 0 To oParts.GetGeometryCount() - 1
                        shapes.Add(oParts.GetGeometryRef(i))
                    Next
                ElseIf oParts.GetGeometryCount() > 0 Then
                    shapes.Add(oParts)
                End If
                For Each oShape As Geometry In shapes
                    Dim chains As List(Of List(Of Double())) = CenterlineChains(oShape, dMaxWidth, dMinWidth, False)
                    If chains.Count = 0 Then Continue For
                    Using fOut As New Feature(hOut.ActiveLayer.GetLayerDefn())
                        DatasetHandle.CopyAttributes(f, fOut)
                        fOut.SetGeometryDirectly(CenterlineGeometry(chains))
                        hOut.ActiveLayer.CreateFeature(fOut)
                    End Using
                Next
            End Sub)
        If bOutside AndAlso oAll.GetGeometryCount() > 0 Then
            For Each chain As List(Of Double()) In CenterlineChains(oAll.UnionCascaded(), dMaxWidth, dMinWidth, True)
                Using fOut As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    fOut.SetGeometryDirectly(CenterlineGeometry(New List(Of List(Of Double())) From {chain}))
                    hOut.ActiveLayer.CreateFeature(fOut)
                End Using
            Next
        End If
        Return hOut
    End Function

    Private Function CenterlineGeometry(ByVal chains As List(Of List(Of Double()))) As Geometry
        Dim g As New Geometry(wkbGeometryType.wkbMultiLineString)
        For Each c As List(Of Double()) In chains
            g.AddGeometryDirectly(DistanceSelectors.SmoothBZLine(c, False, False))
        Next
        Return g
    End Function

    ''' <summary>
    ''' The skeleton of oShape (or, bOutside, of the space between its polygons within their convex
    ''' hull) as vertex chains {x, y, 0, 0}: the Voronoi edges of the densified boundary with both
    ''' ends inside (outside, within the hull). Branches that run from a junction into a corner,
    ''' shorter than the width (twice the distance to the nearest boundary sample) at the junction, are pruned;
    ''' of the rest, the edges with the width at both ends within the range are joined into chains
    ''' between junctions and ends and generalized by a quarter of the sampling step.
    ''' </summary>
    Private Function CenterlineChains(ByVal oShape As Geometry, ByVal dMaxWidth As Double, ByVal dMinWidth As Double,
                                      ByVal bOutside As Boolean) As List(Of List(Of Double()))
        Dim oBoundary As Geometry = oShape.Boundary()
        Dim oEnv As New OSGeo.OGR.Envelope()
        oShape.GetEnvelope(oEnv)
        ' The boundary is sampled finely enough for the narrowest width asked for.
        Dim dBase As Double = If(dMinWidth > 0, dMinWidth, If(dMaxWidth < Double.MaxValue, dMaxWidth / 4,
                                 Math.Min(oEnv.MaxX - oEnv.MinX, oEnv.MaxY - oEnv.MinY) / 20))
        Dim dStep As Double = Math.Max(dBase / 2, oBoundary.Length() / 20000)
        Dim oSamples As Geometry = oBoundary.Clone()
        oSamples.Segmentize(dStep)
        Dim oSites As New Geometry(wkbGeometryType.wkbMultiPoint)
        CollectVertices(oSites, oSamples)
        Dim oTree As New KdTree(Of Integer)(2)
        For Each part As List(Of Double()) In DistanceSelectors.SmoothBZParts(oSamples)
            For Each p As Double() In part
                oTree.Insert({p(0), p(1)}, 0)
            Next
        Next
        ' The Voronoi vertices, and which of them lie in the area (one overlay for them all).
        Dim oEdges As Geometry = oSites.VoronoiDiagram(0, 1)
        Dim nodes As New Dictionary(Of (Double, Double), Integer), xy As New List(Of Double())
        For Each part As List(Of Double()) In DistanceSelectors.SmoothBZParts(oEdges)
            For Each p As Double() In part
                If nodes.ContainsKey((p(0), p(1))) Then Continue For
                nodes((p(0), p(1))) = xy.Count
                xy.Add({p(0), p(1), 0, 0})
            Next
        Next
        Dim oNodes As New Geometry(wkbGeometryType.wkbMultiPoint)
        CollectVertices(oNodes, oEdges)
        Dim oArea As Geometry = If(bOutside, oShape.ConvexHull().Difference(oShape), oShape)
        Dim inArea(xy.Count - 1) As Boolean, widths(xy.Count - 1) As Double
        For Each part As List(Of Double()) In DistanceSelectors.SmoothBZParts(oArea.Intersection(oNodes))
            For Each p As Double() In part
                inArea(nodes((p(0), p(1)))) = True
            Next
        Next
        Dim adj As New List(Of List(Of Integer))
        For n As Integer = 0 To xy.Count - 1
            adj.Add(New List(Of Integer))
            If Not inArea(n) Then Continue For
            Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest({xy(n)(0), xy(n)(1)}, 1)
            If oNear.MoveNext() Then widths(n) = 2 * oNear.Distance
        Next
        For Each part As List(Of Double()) In DistanceSelectors.SmoothBZParts(oEdges)
            Dim a As Integer = nodes((part(0)(0), part(0)(1))), b As Integer = nodes((part(part.Count - 1)(0), part(part.Count - 1)(1)))
            If a = b OrElse Not inArea(a) OrElse Not inArea(b) OrElse adj(a).Contains(b) Then Continue For
            adj(a).Add(b)
            adj(b).Add(a)
        Next
        Dim Dist As Func(Of Integer, Integer, Double) =
            Function(a As Integer, b As Integer) Math.Sqrt((xy(a)(0) - xy(b)(0)) ^ 2 + (xy(a)(1) - xy(b)(1)) ^ 2)
        ' Corner branches: from an end to the first junction, shorter than the width there; all
        ' the branches of one round go together, so two corners of one end both go.
        Dim pruned As New List(Of List(Of Integer)) From {Nothing}
        While pruned.Count > 0
            pruned.Clear()
            For n As Integer = 0 To adj.Count - 1
                If adj(n).Count <> 1 Then Continue For
                Dim chain As New List(Of Integer) From {n}
                Dim cur As Integer = adj(n)(0), dLen As Double = Dist(n, cur)
                While adj(cur).Count = 2
                    Dim nxt As Integer = If(adj(cur)(0) = chain(chain.Count - 1), adj(cur)(1), adj(cur)(0))
                    chain.Add(cur)
                    dLen += Dist(cur, nxt)
                    cur = nxt
                End While
                If adj(cur).Count < 3 OrElse dLen >= widths(cur) Then Continue For
                chain.Add(cur)
                pruned.Add(chain)
            Next
            For Each chain As List(Of Integer) In pruned
                For k As Integer = 1 To chain.Count - 1
                    adj(chain(k - 1)).Remove(chain(k))
                    adj(chain(k)).Remove(chain(k - 1))
                Next
            Next
        End While
        ' Only stretches within the width range stay.
        For n As Integer = 0 To adj.Count - 1
            Dim a As Integer = n
            adj(n).RemoveAll(Function(b) Math.Min(widths(a), widths(b)) < dMinWidth OrElse Math.Max(widths(a), widths(b)) > dMaxWidth)
        Next
        ' Chains from every end or junction, then the closed loops left.
        Dim chains As New List(Of List(Of Double()))
        Dim used As New HashSet(Of Long)
        Dim EdgeKey As Func(Of Integer, Integer, Long) = Function(a As Integer, b As Integer) CLng(Math.Min(a, b)) * Integer.MaxValue + Math.Max(a, b)
        For iPass As Integer = 0 To 1
            For n As Integer = 0 To adj.Count - 1
                If iPass = 0 AndAlso adj(n).Count = 2 Then Continue For
                For Each m As Integer In adj(n)
                    If Not used.Add(EdgeKey(n, m)) Then Continue For
                    Dim pts As New List(Of Double()) From {xy(n), xy(m)}
                    Dim prev As Integer = n, cur As Integer = m
                    While adj(cur).Count = 2
                        Dim nxt As Integer = If(adj(cur)(0) = prev, adj(cur)(1), adj(cur)(0))
                        If Not used.Add(EdgeKey(cur, nxt)) Then Exit While
                        pts.Add(xy(nxt))
                        prev = cur
                        cur = nxt
                    End While
                    chains.Add(DistanceSelectors.SmoothBZGeneralize(pts, dStep / 4))
                Next
            Next
        Next
        Return chains
    End Function

End Module
End Namespace
