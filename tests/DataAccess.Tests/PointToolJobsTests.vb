Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The point-tool workers behind CYVOVOOutRun.25.vb (clean, DBSCAN, disperse, angle and
''' position, rectangles, regular polygons, snap), called as their entry points call them.
''' </summary>
Public Class PointToolJobsTests
    Inherits FolderTests

    ''' <summary>"x y" of a row's vertex i, rounded to 4 decimals.</summary>
    Private Shared Function XY(ByVal row As Dictionary(Of String, String), Optional ByVal i As Integer = 0) As String
        ' Rounding hides floating error in computed coordinates such as 5 + 2 cos 30.
        Return Math.Round(Geom(row).GetX(i), 4) & " " & Math.Round(Geom(row).GetY(i), 4)
    End Function

    ''' <summary>"minX maxX minY maxY area" of a row's geometry, rounded to 3 decimals.</summary>
    Private Shared Function Box(ByVal row As Dictionary(Of String, String)) As String
        Dim e As New OSGeo.OGR.Envelope()
        Dim g As Geometry = Geom(row)
        g.GetEnvelope(e)
        ' Adding zero turns an exact negative zero into a positive one, so it prints as 0 rather
        ' than -0; InvariantCulture keeps the decimal point a dot.
        Return String.Join(" ", {e.MinX, e.MaxX, e.MinY, e.MaxY, g.Area()}.Select(Function(v) Math.Round(v + 0, 3).ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    <Fact>
    Public Sub CleanPointsDropsPointsWithinTheDefaultToleranceAndLinksThem()
        ' The extent is 10 wide, so the tolerance is 0.001.
        Dim h = Points("in.shp", "POINT(0 0)|id=1", "POINT(0.0005 0)|id=2", "POINT(10 0)|id=3", "POINT(10 10)|id=4", "POINT(10.002 10)|id=5")
        ' Point 2 is 0.0005 from point 1, inside 0.001, so it is dropped; points 4 and 5 are 0.002
        ' apart and both stay.
        Dim rows = Written(KeyValueSelectors.CleanPointFeatureClass(h, P("clean.shp"), P("links.shp"), "CleanPoints"))
        Assert.Equal({"1", "3", "4", "5"}, rows.Select(Function(r) r("id")))
        Dim links = ReadLayer(P("links.shp"))
        ' The links layer gets a single row, for the dropped point 2, placed at that point's
        ' position.
        Assert.Equal("2 0", links.Single()("id") & " " & links(0)("64665"))
        Assert.Equal("0.0005 0", XY(links(0), 0))
    End Sub

    <Fact>
    Public Sub DBScanFindsTheDenseGroupsWithTheirBorderPointsAndLeavesTheOutlierAsNoise()
        ' (2.4 0) has too few neighbours to be a core but lies within reach of the core (1 0).
        Dim h = Points("in.shp", "POINT(0 0)|id=1", "POINT(1 0)|id=2", "POINT(0 1)|id=3", "POINT(1 1)|id=4", "POINT(2.4 0)|id=5",
                       "POINT(10 10)|id=6", "POINT(11 10)|id=7", "POINT(10 11)|id=8", "POINT(5 5)|id=9")
        ' The tolerance is 1.5 and the minimum is 3. (10 10) has only two neighbours within 1.5
        ' yet is a core, so the count includes the point itself. Rows stay in input order, with 0
        ' for noise.
        Dim rows = Written(KeyValueSelectors.PointsDBScanClusters(h, P("pts.shp"), 1.5, 3, "Point"))
        Assert.Equal({"1", "1", "1", "1", "1", "2", "2", "2", "0"}, rows.Select(Function(r) r("CLUSTER_ID")))
        ' (2.4 0) is 1.4 from (1 0) but 1.72 from (1 1), so it joins cluster 1 as a border point.
        Assert.Equal("5", rows(4)("id"))
        rows = Written(KeyValueSelectors.PointsDBScanClusters(h, P("poly.shp"), 1.5, 3, "Polygon"))
        ' The polygon output has one row per cluster, with 5 points in the first and 3 in the
        ' second; noise is excluded.
        Assert.Equal({"1 5", "2 3"}, rows.Select(Function(r) r("CLUSTER_ID") & " " & r("NUM_POINTS")))
        ' The border point enlarges the hull: its edge from (2.4 0) to (1 1) is at y 0.286 where x
        ' is 2, above (2 0.2).
        Assert.True(Geom(rows(0)).Contains(Geometry.CreateFromWkt("POINT(2 0.2)")))
        Assert.False(Geom(rows(1)).Contains(Geometry.CreateFromWkt("POINT(5 5)")))
        ' A tolerance or minimum that finds nothing is refused.
        Assert.Null(KeyValueSelectors.PointsDBScanClusters(h, P("t0.shp"), 0, 3, "Point"))
        Assert.Null(KeyValueSelectors.PointsDBScanClusters(h, P("m0.shp"), 1.5, 0, "Point"))
    End Sub

    <Fact>
    Public Sub DispersePointsSpreadsOnlyTheCoincidentPointsEvenlyOrAtRandom()
        Dim h = Points("in.shp", "POINT(5 5)|id=1", "POINT(5 5)|id=2", "POINT(0 0)|id=3", "POINT(5 5)|id=4")
        ' The code passed for regular.shp sets the three points at (5 5) on a circle of radius 2,
        ' 120 degrees apart and starting due north. That gives (5 7), then 5 ± 2 cos 30 = 6.7321
        ' or 3.2679 at y 5 - 1 = 4. Point 3 is alone and does not move.
        Dim rows = Written(KeyValueSelectors.DispersePointFeatures(h, P("regular.shp"), 2, "91860"))
        Assert.Equal({"5 7", "6.7321 4", "0 0", "3.2679 4"}, rows.Select(Function(r) XY(r)))
        rows = Written(KeyValueSelectors.DispersePointFeatures(h, P("random.shp"), 2, "91892"))
        Dim c As Geometry = Geometry.CreateFromWkt("POINT(5 5)")
        ' Random placements stay within the distance 2 of the shared point.
        Assert.All({0, 1, 3}, Sub(i) Assert.InRange(Geom(rows(i)).Distance(c), 0, 2))
        Assert.Equal("POINT (0 0)", rows(2)(""))
        ' The four geometries all differ: three dispersed points plus the untouched (0 0).
        Assert.Equal(3, rows.Select(Function(r) r("")).Distinct().Count() - 1)
        ' A distance of 0 gives Nothing.
        Assert.Null(KeyValueSelectors.DispersePointFeatures(h, P("zero.shp"), 0, "91860"))
    End Sub

    <Fact>
    Public Sub AngleAndPositionMeasuresFromTheNearestReferencePointWithinTheTolerance()
        Dim hIn = Points("in.shp", "POINT(3 4)|id=1", "POINT(100 -2)|id=2", "POINT(50 50)|id=3")
        Dim hRef = Points("ref.shp", "POINT(0 0)|name=a", "POINT(100 0)|name=b")
        ' With tolerance 10, (3 4) is 5 from reference 0 and (100 -2) is 2 from reference 1, while
        ' (50 50) has no reference within reach.
        Dim rows = Written(KeyValueSelectors.PointsAngleAndPositionFromReference(hIn, hRef, P("out.shp"), 10, True))
        Dim Num As Func(Of String, String) = Function(v) If(v = "", "", Math.Round(CDbl(v), 2).ToString(Globalization.CultureInfo.InvariantCulture))
        ' ANGLE is the bearing clockwise from north, from the reference to the point. dx 3 and dy
        ' 4 give atan(3/4) = 36.87, and due south gives 180. The unmatched point gets empty
        ' fields.
        Assert.Equal({"1 0 5 36.87", "2 1 2 180", "3   "},
                     rows.Select(Function(r) r("id") & " " & r("REF_FID") & " " & Num(r("DISTANCE")) & " " & Num(r("ANGLE"))))
        ' The input point keeps its own position.
        Assert.Equal("POINT (3 4)", rows(0)(""))
    End Sub

    <Fact>
    Public Sub PointsToRectanglesAnchorsTheCornerOrCentreAndReadsFields()
        Dim h = Points("in.shp", "POINT(10 10)|W=4|L=2|A=90", "POINT(0 0)|W=0|L=2|A=0")
        ' With LB, the point is the lower-left corner of a 4 by 2 rectangle: (10 10) gives x 10 to
        ' 14 and y 10 to 12, area 8.
        Dim rows = Written(KeyValueSelectors.PointsToRectanglePolygons(h, P("lb.shp"), "LB", 4, "", 2, "", 0, ""))
        Assert.Equal({"10 14 10 12 8", "0 4 0 2 8"}, rows.Select(AddressOf Box))
        ' Width from W, turned by A about the centre; the zero width gets no rectangle.
        rows = Written(KeyValueSelectors.PointsToRectanglePolygons(h, P("c.shp"), "Center", 0, "W", 0, "L", 0, "A"))
        ' (10 10) with W 4 and L 2 spans x 8 to 12 and y 9 to 11. Turned 90 degrees about the
        ' centre, that becomes x 9 to 11 and y 8 to 12.
        Assert.Equal("9 11 8 12 8", Box(rows.Single()))
        rows = Written(KeyValueSelectors.PointsToRectanglePolygons(h, P("rt.shp"), "RT", 4, "", 2, "", 0, ""))
        ' With RT, the point is the upper-right corner: x 6 to 10 and y 8 to 10.
        Assert.Equal("6 10 8 10 8", Box(rows(0)))
        ' A width field the layer lacks gives Nothing.
        Assert.Null(KeyValueSelectors.PointsToRectanglePolygons(h, P("bad.shp"), "LB", 0, "NOFIELD", 2, "", 0, ""))
    End Sub

    <Fact>
    Public Sub RegularPolygonsReadTheSizeAsSideInscribedOrCircumscribedRadius()
        Dim h = Points("in.shp", "POINT(0 0)|S=2|A=45")
        ' Size 2 read as the side gives a square from -1 to 1, with its sides parallel to the axes
        ' at angle 0.
        Assert.Equal("-1 1 -1 1 4", Box(Written(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("side.shp"), 4, "91772", 2, "", 0, "")).Single()))
        ' The mode used for in.gpkg puts the vertices 1 from the centre, so the square's diagonal
        ' is 2 and its area is 2.
        Assert.Equal(2.0, Geom(Written(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("in.gpkg"), 4, "91736", 1, "", 0, "")).Single()).Area(), 6)
        ' The mode used for out.shp puts the sides 1 from the centre, giving the same 2 by 2
        ' square as a side of 2.
        Assert.Equal("-1 1 -1 1 4", Box(Written(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("out.shp"), 4, "91753", 1, "", 0, "")).Single()))
        ' Size and angle from fields: the square turned 45 degrees reaches sqrt(2) out.
        Assert.Equal("-1.414 1.414 -1.414 1.414 4", Box(Written(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("f.shp"), 4, "91772", 0, "S", 0, "A")).Single()))
        Dim hex = Geom(Written(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("hex.shp"), 6, "91772", 1, "", 0, "")).Single())
        ' A hexagon of side 1 is six equilateral triangles, so its area is 6 × √3/4 = 3√3/2.
        Assert.Equal(3 * Math.Sqrt(3) / 2, hex.Area(), 6)
        ' Two sides cannot make a polygon, so the worker returns Nothing.
        Assert.Null(KeyValueSelectors.PointsToRegularPolygonFeatures(h, P("two.shp"), 2, "91772", 1, "", 0, ""))
    End Sub

    <Fact>
    Public Sub SnapPointsMovesPointsOntoTheNearestVertexOrEdgeWithinTheDistance()
        Dim hIn = Points("in.shp", "POINT(3 0.4)|id=1", "POINT(0.2 0.1)|id=2", "POINT(5 5)|id=3")
        Dim hRef = Layer("ref.shp", wkbGeometryType.wkbLineString25D, "LINESTRING Z (0 0 0,10 0 10)")
        ' With "ve", (3 0.4) drops onto the edge at (3 0). (0.2 0.1) also goes to the edge, 0.1
        ' away, rather than to the vertex (0 0), 0.22 away. (5 5) is beyond 0.5 and stays.
        Dim rows = Written(KeyValueSelectors.SnapPointFeatures(hIn, hRef, P("ve.shp"), 0.5, "ve", False, True))
        Assert.Equal({"3 0", "0.2 0", "5 5"}, rows.Select(Function(r) XY(r)))
        ' With "v1", only vertices count: (3 0.4) is 3 from the nearest vertex and stays, while
        ' (0.2 0.1) moves to (0 0).
        rows = Written(KeyValueSelectors.SnapPointFeatures(hIn, hRef, P("v1.shp"), 0.5, "v1", False, True))
        Assert.Equal({"3 0.4", "0 0", "5 5"}, rows.Select(Function(r) XY(r)))
        ' With Z: a snapped point takes the line's Z there.
        rows = Written(KeyValueSelectors.SnapPointFeatures(hIn, hRef, P("z.shp"), 0.5, "ve", True, True))
        ' Z runs from 0 to 10 as x goes from 0 to 10, so the point snapped to (3 0) gets Z 3.
        Assert.Equal("POINT Z (3 0 3)", rows(0)(""))
        ' The point left unsnapped still keeps its attributes.
        Assert.Equal("3", rows(2)("id"))
    End Sub

End Class
