Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The workers behind CYVOVOOutRun.4.vb (closest points, connections, Thiessen polygons,
''' convex hull, attribute transfer), called as their entry points call them.
''' </summary>
Public Class ProximityJobsTests
    Inherits FolderTests

    <Fact>
    Public Sub FindClosestPointLinksEachPointToItsNearestWithinTheCutOff()
        Dim h As DatasetHandle = Points("p.shp", "POINT (0 0)|name=a", "POINT (1 0)|name=b", "POINT (5 0)|name=c", "POINT (100 100)|name=d")
        ' With a cut-off of 10, a and b point at each other 1 apart and c points at b 4 away; d's
        ' nearest point is more than 100 away, so d gets no line.
        Dim rows = Written(GeoprocessingTools.FindClosestPoint(h, P("near.shp"), 10))
        Assert.Equal({"LINESTRING (0 0,1 0)", "LINESTRING (1 0,0 0)", "LINESTRING (5 0,1 0)"}, rows.Select(Function(r) r("")))
        ' Each line starts at its own point and carries that point's name.
        Assert.Equal({"a", "b", "c"}, rows.Select(Function(r) r("name")))
    End Sub

    <Fact>
    Public Sub ConnectToClosestPointJoinsEveryPairWithinTheCutOffOnceOrBothWays()
        Dim h As DatasetHandle = Points("p.shp", "POINT (0 0)|name=a", "POINT (1 0)|name=b", "POINT (0 2)|name=c")
        ' a-c is exactly the cut-off and counts; b-c (2.24) does not.
        Dim once = Written(GeoprocessingTools.ConnectToClosestPoint(h, P("once.shp"), 2, False))
        ' Once, each pair in reach gives a single line that starts at the point that comes first
        ' in the input.
        Assert.Equal({"LINESTRING (0 0,1 0)", "LINESTRING (0 0,0 2)"}, once.Select(Function(r) r("")))
        Dim both = Written(GeoprocessingTools.ConnectToClosestPoint(h, P("both.shp"), 2, True))
        ' Both ways, the same two pairs each give two lines, and each line carries the name of its
        ' starting point, c for the line from (0 2).
        Assert.Equal(4, both.Count)
        Assert.Contains(both, Function(r) r("") = "LINESTRING (0 2,0 0)" AndAlso r("name") = "c")
    End Sub

    <Fact>
    Public Sub ConnectUnstructuredPointsChainsFromTheEndsClosesRingsAndAvoidsLoopsOnRequest()
        Dim h As DatasetHandle = Points("p.shp", "POINT (2 0)", "POINT (0 0)", "POINT (3 0)", "POINT (1 0)",
                                        "POINT (10 10)", "POINT (11 10)", "POINT (10 11)")
        ' The line points come in the order 2, 0, 3, 1 and are chained from the end point (0 0),
        ' one unit at a time. All three sides of the triangle (1, 1 and about 1.41) are under 1.5,
        ' so the triangle closes into a ring of four points, the first repeated.
        Dim rows = Written(GeoprocessingTools.ConnectUnstructuredPoints(h, P("chains.shp"), 1.5, False))
        Assert.Equal(2, rows.Count)
        Assert.Equal("LINESTRING (0 0,1 0,2 0,3 0)", rows(0)(""))
        Dim ring As Geometry = Geometry.CreateFromWkt(rows(1)(""))
        Assert.Equal(4, ring.GetPointCount())
        Assert.True(ring.IsRing())
        ' Without loops the triangle's long side goes: (10 10) lies between its ends.
        rows = Written(GeoprocessingTools.ConnectUnstructuredPoints(h, P("noloops.shp"), 1.5, True))
        Assert.Equal("LINESTRING (0 0,1 0,2 0,3 0)", rows(0)(""))
        Dim open As Geometry = Geometry.CreateFromWkt(rows(1)(""))
        Assert.Equal({3, 10, 10}, {open.GetPointCount(), open.GetX(1), open.GetY(1)})
    End Sub

    <Fact>
    Public Sub BuildThiessenCutsTheCellsToTheWidenedExtentAndKeepsEachPointsAttributes()
        Dim h As DatasetHandle = Points("p.shp", "POINT (0 0)|name=a", "POINT (10 0)|name=b")
        ' The extent x 0..10, y 0..0 is widened by 5 to -5..15 by -5..5, and the bisector at x = 5
        ' splits it into two 10 x 10 cells of area 100.
        Dim rows = Written(GeoprocessingTools.BuildThiessen(h, P("cells.shp"), 5, True))
        Assert.Equal({"a", "b"}, rows.Select(Function(r) r("name")))
        Dim cellA As Geometry = Geometry.CreateFromWkt(rows(0)(""))
        Assert.Equal(100.0, cellA.Area(), 6)
        Assert.True(cellA.Contains(Geometry.CreateFromWkt("POINT (-4 4)")))
        Assert.Equal(100.0, Geometry.CreateFromWkt(rows(1)("")).Area(), 6)
        ' With False the point attributes are not copied onto the cells.
        rows = Written(GeoprocessingTools.BuildThiessen(h, P("bare.shp"), 5, False))
        Assert.False(rows(0).ContainsKey("name"))
    End Sub

    <Fact>
    Public Sub BuildThiessenGivesPointsOnOneLineAStripEachWithoutBuffer()
        Dim h As DatasetHandle = Points("line.shp", "POINT (0 0)", "POINT (10 0)", "POINT (20 0)")
        ' With no buffer, the extent of points on one line still gets a y range of -10 to 10, and
        ' the bisectors at x = 5 and x = 15 cut it into three strips.
        Assert.Equal({"0 5 -10 10", "5 15 -10 10", "15 20 -10 10"},
                     Rows(Written(GeoprocessingTools.BuildThiessen(h, P("strips.shp"), 0, True)), "minx", "maxx", "miny", "maxy"))
    End Sub

    <Fact>
    Public Sub ConvexHullWritesOnePolygonOrNothingForPointsOnALine()
        Dim h As DatasetHandle = Points("p.shp", "POINT (0 0)", "POINT (4 0)", "POINT (4 3)", "POINT (1 1)", "POINT (0 3)")
        ' The hull is the 4 x 3 rectangle with area 12; (1 1) lies inside it and adds no corner.
        Dim rows = Written(GeoprocessingTools.ConvexHull(h, P("hull.shp")))
        Assert.Single(rows)
        Assert.Equal(12.0, Geometry.CreateFromWkt(rows(0)("")).Area(), 6)
        h = Points("line.shp", "POINT (0 0)", "POINT (1 1)", "POINT (2 2)")
        ' Points that all lie on one line have no hull with area, so the worker returns Nothing
        ' and creates no file.
        Assert.Null(GeoprocessingTools.ConvexHull(h, P("flat.shp")))
        Assert.False(File.Exists(P("flat.shp")))
    End Sub

    <Fact>
    Public Sub TransferPolylineAttributesTakesTheSourceWithTheMostVertexPairs()
        Dim sTarget As String = WriteLayer(P("t.shp"), wkbGeometryType.wkbLineString, 0,
            "LINESTRING (0 0,5 0,10 0)|id=1", "LINESTRING (0 5,10 5)|id=2", "LINESTRING (50 50,60 50)|id=3")
        Dim sSource As String = WriteLayer(P("s.shp"), wkbGeometryType.wkbLineString, 0,
            "LINESTRING (0 0.1,10 0.1)|name=x|kind=k1", "LINESTRING (0 5.2,5 5.2,10 5.3)|name=y|kind=k2",
            "LINESTRING (0 0.4,10 0.4)|name=w|kind=k3")
        ' The wizard joins the chosen fields with the 5274 key; the entry narrows the distance to Single.
        Dim rows = Written(AttributeTransferTool.TransferPolylineAttributes(DatasetHandle.OpenDataset(sTarget, ""),
            DatasetHandle.OpenDataset(sSource, ""), P("out.shp"), CSng(0.5), "name" & StringDecoder.Decode(5274), "", ""))
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) r("id")))
        Assert.Equal({"x", "y", ""}, rows.Select(Function(r) r("name")))
        Assert.False(rows(0).ContainsKey("kind"))
    End Sub

    <Fact>
    Public Sub TransferAttributesPolygonsToPolylinesReplacesConcatenatesAndTransfers()
        Dim oTarget As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString,
            "LINESTRING (1 5,19 5)|id=1|zone=z|name=n", "LINESTRING (30 30,40 30)|id=2|zone=z|name=n")
        Dim oSource As DatasetHandle = Layer("zones.shp", wkbGeometryType.wkbPolygon,
            "POLYGON ((0 0,5 0,5 10,0 10,0 0))|zone=A|code=10", "POLYGON ((5 0,20 0,20 10,5 10,5 0))|zone=B|code=20")
        ' The rules as the entry point parses them; a rule without a method replaces.
        Dim rules = UpdateRuleParser.ParseUpdateRules(oTarget, "zone:zone CONCATENATE;name:zone", StringDecoder.Decode(5708))
        Dim rows = Written(GeoprocessingTools2.TransferAttributesPolygonsToPolylines(oTarget, oSource, P("out.shp"), rules, "code"))
        Assert.Equal({"z;B;A", "z"}, rows.Select(Function(r) r("zone")))
        Assert.Equal({"B", "n"}, rows.Select(Function(r) r("name")))
        Assert.Equal({"20", ""}, rows.Select(Function(r) r("code")))
        Assert.Equal("LINESTRING (1 5,19 5)", rows(0)(""))
    End Sub

End Class
