Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools2 that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools2

    ''' <summary>
    ''' Writes the outer boundary of the polygon set: the polygons are dissolved and each separate
    ''' part is written as one polygon of its outer ring, the holes filled; bOption keeps the holes
    ''' (the inner boundaries) as well. The entry passes False as bOption. Nothing when the layer
    ''' holds no polygon.
    ''' </summary>
    Public Function PolygonOuterBoundary(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                         ByVal bOption As Boolean) As DatasetHandle
        Dim oAll As New Geometry(wkbGeometryType.wkbMultiPolygon)
        Dim oFeatures As New List(Of Feature)
        GeoprocessingTools.ReadPointFeatures(ds, oFeatures)
        For Each oFeature As Feature In oFeatures
            NoOverlapAddParts(oFeature.GetGeometryRef(), oAll)
            oFeature.Dispose()
        Next
        If oAll.GetGeometryCount() = 0 Then Return Nothing
        Dim oUnion As Geometry = oAll.UnionCascaded()

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, ds.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        Dim oParts As New Geometry(wkbGeometryType.wkbMultiPolygon)
        NoOverlapAddParts(oUnion, oParts)
        For i As Integer = 0 To oParts.GetGeometryCount() - 1
            Dim oPart As Geometry = oParts.GetGeometryRef(i)
            Dim oOuter As New Geometry(wkbGeometryType.wkbPolygon)
            For r As Integer = 0 To If(bOption, oPart.GetGeometryCount() - 1, 0)
                oOuter.AddGeometry(oPart.GetGeometryRef(r))
            Next
            NoOverlapWrite(oOutDS, oOuter, Nothing)
        Next
        Return oOutDS
    End Function

    ''' <summary>
    ''' Buffers polygons so that neighbouring buffers do not overlap: each polygon gets the part of
    ''' its buffer (dBufferDist) that lies nearer to it than to any other polygon and outside the
    ''' other polygons; with bMerge the polygon itself is added to it (the enlarged polygon), else
    ''' the zone around it is written. The output carries sPolygonIDField of its polygon.
    ''' sPrecision sets the linear approximation of the lines between neighbours (see
    ''' NoOverlapStep).
    ''' </summary>
    Public Function BufferPolygonsNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dBufferDist As Double, ByVal sPolygonIDField As String,
                                             ByVal bMerge As Boolean, ByVal sPrecision As String) As DatasetHandle
        If dBufferDist <= 0 Then Return Nothing
        Dim oFeatures As New List(Of Feature)
        GeoprocessingTools.ReadPointFeatures(ds, oFeatures)
        Dim oDistances As List(Of Double) = oFeatures.Select(Function(f) dBufferDist).ToList()
        Return NoOverlapWriteZones(ds, sOutFName, oFeatures, oDistances, sPolygonIDField, NoOverlapStep(sPrecision, dBufferDist), True, bMerge)
    End Function

    ''' <summary>
    ''' Buffers lines so that neighbouring buffers do not overlap: each line gets the part of its
    ''' buffer that lies nearer to it than to any other line. The distance of a line is its value
    ''' of sBufferField when that is a field of the layer, else dBufferDist; a line with no
    ''' distance above 0 gets no buffer. The output carries sPolylineIDField of its line.
    ''' sPrecision as for polygons.
    ''' </summary>
    Public Function BufferPolylinesNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sPolylineIDField As String, ByVal dBufferDist As Double,
                                              ByVal sBufferField As String, ByVal sPrecision As String) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        GeoprocessingTools.ReadPointFeatures(ds, oFeatures)
        Dim iField As Integer = ds.ActiveLayer.FindFieldIndex(If(sBufferField, ""), 0)
        Dim oDistances As List(Of Double) = oFeatures.Select(Function(f) If(iField >= 0, f.GetFieldAsDouble(iField), dBufferDist)).ToList()
        Dim dMin As Double = oDistances.Where(Function(d) d > 0).DefaultIfEmpty(0).Min()
        If dMin <= 0 Then Return Nothing
        Return NoOverlapWriteZones(ds, sOutFName, oFeatures, oDistances, sPolylineIDField, NoOverlapStep(sPrecision, dMin), False, False)
    End Function

    ''' <summary>
    ''' Buffers points so that neighbouring buffers do not overlap: each point gets its buffer
    ''' (dBufferDist) cut to its Voronoi cell, with the point's attributes.
    ''' </summary>
    Public Function BufferPointsNoOverlaps(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                           ByVal dBufferDist As Double) As DatasetHandle
        If dBufferDist <= 0 Then Return Nothing
        Dim oFeatures As New List(Of Feature)
        GeoprocessingTools.ReadPointFeatures(ds, oFeatures)
        Dim oDistances As List(Of Double) = oFeatures.Select(Function(f) dBufferDist).ToList()
        Return NoOverlapWriteZones(ds, sOutFName, oFeatures, oDistances, Nothing, 0, False, False)
    End Function

    ''' <summary>
    ''' The spacing of the points sampled along the features, whose Voronoi cells give the lines
    ''' between neighbours: a tenth of the distance for NORMAL (the entries' default, and the
    ''' wizard's first entry 75333); the wizard's finer entries (75346 "04", 75359 "005") take 0.04
    ''' and 0.005 of it.
    ''' </summary>
    Private Function NoOverlapStep(ByVal sPrecision As String, ByVal dDist As Double) As Double
        Select Case Trim(If(sPrecision, ""))
            Case StringDecoder.Decode(75346)
                Return dDist * 0.04
            Case StringDecoder.Decode(75359)
                Return dDist * 0.005
            Case Else
                Return dDist * 0.1
        End Select
    End Function

    ''' <summary>
    ''' Writes the zone of each feature: its buffer within the part of the plane nearer to it than
    ''' to the others (the Voronoi cells of points sampled every dStep along the features, or of
    ''' their vertices when dStep is 0). bAreas: the other polygons are cut out, and the feature's
    ''' own polygon is added (bMerge) or cut out. The output carries sIDField, or every field when
    ''' sIDField is Nothing. Nothing when no zone is left.
    ''' </summary>
    Private Function NoOverlapWriteZones(ByVal ds As DatasetHandle, ByVal sOutFName As String, ByVal oFeatures As List(Of Feature),
                                         ByVal oDistances As List(Of Double), ByVal sIDField As String, ByVal dStep As Double,
                                         ByVal bAreas As Boolean, ByVal bMerge As Boolean) As DatasetHandle
        Dim n As Integer = oFeatures.Count
        Dim oShapes As List(Of Geometry) = oFeatures.Select(Function(f) f.GetGeometryRef()).ToList()
        Dim oBuffers As List(Of Geometry) = Enumerable.Range(0, n).Select(Function(i) If(oDistances(i) > 0, oShapes(i).Buffer(oDistances(i)), Nothing)).ToList()

        ' Points sampled along each feature, and the Voronoi cells that are nearest to each feature.
        Dim oSites As New Geometry(wkbGeometryType.wkbMultiPoint)
        Dim oTree As New KdTree(Of Integer)(2)
        Dim oSeen As New HashSet(Of Tuple(Of Double, Double))
        For i As Integer = 0 To n - 1
            Dim oSample As Geometry = If(bAreas, oShapes(i).Boundary(), oShapes(i).Clone())
            If dStep > 0 Then oSample.Segmentize(dStep)
            NoOverlapAddSites(oSample, i, If(dStep > 0, dStep, oDistances.Max()) * 0.0001, oSites, oTree, oSeen)
        Next
        Dim oRegions As New List(Of Geometry)
        For i As Integer = 0 To n - 1
            oRegions.Add(New Geometry(wkbGeometryType.wkbMultiPolygon))
        Next
        If n > 1 Then
            ' The Voronoi edges of the sites, with a frame around all buffers, cut the plane into
            ' cells; the cells of a feature's sites make its region.
            Dim d As Double = oDistances.Max()
            Dim dGrid As Double = If(dStep > 0, dStep, d) * 0.000001
            Dim oEnvelopes As List(Of OSGeo.OGR.Envelope) = oShapes.Select(Function(g)
                                                                              Dim e As New OSGeo.OGR.Envelope()
                                                                              g.GetEnvelope(e)
                                                                              Return e
                                                                          End Function).ToList()
            Dim oFrame As Geometry = Geometry.CreateFromWkt(String.Format(Globalization.CultureInfo.InvariantCulture, "POLYGON (({0} {1},{2} {1},{2} {3},{0} {3},{0} {1}))",
                                                                          oEnvelopes.Min(Function(e) e.MinX) - 2 * d, oEnvelopes.Min(Function(e) e.MinY) - 2 * d,
                                                                          oEnvelopes.Max(Function(e) e.MaxX) + 2 * d, oEnvelopes.Max(Function(e) e.MaxY) + 2 * d))
            Dim oBorders As New Geometry(wkbGeometryType.wkbMultiLineString)
            Dim oEdges As Geometry = oSites.VoronoiDiagram(0, 1, oFrame)
            For c As Integer = 0 To oEdges.GetGeometryCount() - 1
                ' Each edge's ends are worked out on their own and may miss the next edge's by the
                ' last digits: a fine grid makes them meet for the polygonize.
                Dim oEdge As Geometry = oEdges.GetGeometryRef(c)
                For k As Integer = 0 To oEdge.GetPointCount() - 1
                    oEdge.SetPoint_2D(k, Math.Round(oEdge.GetX(k) / dGrid) * dGrid, Math.Round(oEdge.GetY(k) / dGrid) * dGrid)
                Next
                oBorders.AddGeometry(oEdge)
            Next
            Dim oFaces As Geometry = oBorders.Intersection(oFrame).Union(oFrame.Boundary()).Polygonize()
            For c As Integer = 0 To oFaces.GetGeometryCount() - 1
                Dim oInner As Geometry = oFaces.GetGeometryRef(c).PointOnSurface()
                Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(New Double() {oInner.GetX(0), oInner.GetY(0)}, 1)
                If oNear.MoveNext() Then oRegions(oNear.CurrentItem).AddGeometry(oFaces.GetGeometryRef(c))
            Next
        End If

        Dim oOutDS As DatasetHandle = Nothing
        For i As Integer = 0 To n - 1
            If oBuffers(i) Is Nothing Then Continue For
            Dim oZone As Geometry = oBuffers(i)
            If n > 1 Then oZone = oZone.Intersection(oRegions(i).UnionCascaded())
            If bAreas Then
                For j As Integer = 0 To n - 1
                    If j <> i AndAlso oZone.Intersects(oShapes(j)) Then oZone = oZone.Difference(oShapes(j))
                Next
                oZone = If(bMerge, oZone.Union(oShapes(i)), oZone.Difference(oShapes(i)))
            End If
            If oZone Is Nothing OrElse oZone.IsEmpty() OrElse oZone.Area() <= 0 Then Continue For
            If oOutDS Is Nothing Then
                oOutDS = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, ds.ActiveLayer.GetSpatialRef())
                If oOutDS Is Nothing Then Exit For
                Dim iID As Integer = ds.ActiveLayer.FindFieldIndex(If(sIDField, ""), 0)
                If sIDField Is Nothing Then
                    oOutDS.CopyFields(ds)
                ElseIf iID >= 0 Then
                    oOutDS.ActiveLayer.CreateField(ds.ActiveLayer.GetLayerDefn().GetFieldDefn(iID), 1)
                End If
            End If
            NoOverlapWrite(oOutDS, oZone, oFeatures(i))
        Next
        For Each f As Feature In oFeatures
            f.Dispose()
        Next
        Return oOutDS
    End Function

    ''' <summary>
    ''' Adds the vertices of g not seen yet to the sites, each known in the tree by its feature.
    ''' Each site is moved by dJitter in a direction of its own, so that evenly spaced sites along
    ''' parallel features do not lie four on a circle, where the diagram comes out broken.
    ''' </summary>
    Private Sub NoOverlapAddSites(ByVal g As Geometry, ByVal iOwner As Integer, ByVal dJitter As Double, ByVal oSites As Geometry,
                                  ByVal oTree As KdTree(Of Integer), ByVal oSeen As HashSet(Of Tuple(Of Double, Double)))
        For k As Integer = 0 To g.GetGeometryCount() - 1
            NoOverlapAddSites(g.GetGeometryRef(k), iOwner, dJitter, oSites, oTree, oSeen)
        Next
        For k As Integer = 0 To g.GetPointCount() - 1
            If Not oSeen.Add(Tuple.Create(g.GetX(k), g.GetY(k))) Then Continue For
            Dim dAngle As Double = oSites.GetGeometryCount() * 2.399963
            Dim p As Double() = {g.GetX(k) + dJitter * Math.Cos(dAngle), g.GetY(k) + dJitter * Math.Sin(dAngle)}
            Dim oSite As New Geometry(wkbGeometryType.wkbPoint)
            oSite.AddPoint_2D(p(0), p(1))
            oSites.AddGeometryDirectly(oSite)
            oTree.Insert(p, iOwner)
        Next
    End Sub

    ''' <summary>Adds the polygons of g (a polygon, multipolygon or collection) to oParts.</summary>
    Private Sub NoOverlapAddParts(ByVal g As Geometry, ByVal oParts As Geometry)
        If g Is Nothing Then Return
        Select Case Ogr.GT_Flatten(g.GetGeometryType())
            Case wkbGeometryType.wkbPolygon
                oParts.AddGeometry(g)
            Case wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbGeometryCollection
                For k As Integer = 0 To g.GetGeometryCount() - 1
                    NoOverlapAddParts(g.GetGeometryRef(k), oParts)
                Next
        End Select
    End Sub

    ''' <summary>Writes one polygon feature with the attributes of oSource (Nothing: none).</summary>
    Private Sub NoOverlapWrite(ByVal oOutDS As DatasetHandle, ByVal g As Geometry, ByVal oSource As Feature)
        Dim oPolygons As New Geometry(wkbGeometryType.wkbMultiPolygon)
        NoOverlapAddParts(g, oPolygons)
        FeatureGenerator.WriteGeneratedFeature(oOutDS, If(oPolygons.GetGeometryCount() = 1, oPolygons.GetGeometryRef(0), oPolygons), oSource)
    End Sub

End Module
End Namespace
