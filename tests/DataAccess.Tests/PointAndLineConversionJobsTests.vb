Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.16.vb, called as their entry points call them behind the
''' licence gate: multipoints, polylines and points converted into each other, explode multipart.
''' </summary>
Public Class PointAndLineConversionJobsTests
    Inherits FolderTests

    <Fact>
    Public Sub MultipointsToPolylinesJoinsThePointsInOrderKeepingZ()
        Dim dsIn As DatasetHandle = Layer("mp.shp", wkbGeometryType.wkbMultiPoint25D,
            "MULTIPOINT Z ((0 0 1),(1 1 2),(2 0 3))|name=a", "MULTIPOINT Z ((5 5 0))|name=b")
        ' The single-point multipoint "b" cannot form a line and writes no row. Only "a" remains,
        ' with its vertices in stored order and their Z kept.
        Dim rows = Written(GeometryConverter.MultipointsToPolylines(dsIn, P("pl.shp"), "ESRI Shapefile", True, False))
        Assert.Equal("LINESTRING Z (0 0 1,1 1 2,2 0 3)", rows.Single()(""))
        Assert.Equal("a", rows(0)("name"))
    End Sub

    <Fact>
    Public Sub PolylinesToMultipointsTakesTheVerticesOfEveryPart()
        ' A multi-line stored in a line layer.
        Dim dsIn As DatasetHandle = Layer("pl.shp", wkbGeometryType.wkbLineString, "MULTILINESTRING ((0 0,1 0),(5 5,6 6))|name=a")
        Dim rows = Written(GeometryConverter.PolylinesToMultipoints(dsIn, P("mp.shp"), False, False))
        ' The vertices of both parts are collected, in part order, into one multipoint.
        Assert.Equal("MULTIPOINT ((0 0),(1 0),(5 5),(6 6))", rows.Single()(""))
        Assert.Equal("a", rows(0)("name"))
    End Sub

    <Fact>
    Public Sub PointsToPolylinesGroupsByIdOrdersAndTakesZFromTheField()
        Dim dsIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint,
            "POINT (2 0)|line=1|ord=2|h=12|lnk=7", "POINT (0 0)|line=1|ord=1|h=10|lnk=5",
            "POINT (5 5)|line=2|ord=1|h=0|lnk=9", "POINT (4 0)|line=1|ord=3|h=14|lnk=6")
        ' Points are grouped by line and sorted by ord, and h supplies each vertex's Z.
        Dim rows = Written(GeometryConverter.PointsToLines(dsIn, P("lines.shp"), "line", "ord", StringDecoder.Decode(773), "h", "", "lnk"))
        Assert.Equal("LINESTRING Z (0 0 10,2 0 12,4 0 14)", rows.Single()(""))
        Assert.Equal("1", rows(0)("line"))
        ' lnk comes from the point with ord 1, the first in order, not from the first point in the
        ' layer (7).
        Assert.Equal("5", rows(0)("lnk"))
        ' Only the grouping field and lnk are carried; ord and h are not written as attributes.
        Assert.Equal({"", "line", "lnk"}, rows(0).Keys.OrderBy(Function(k) k))
    End Sub

    <Fact>
    Public Sub PointsToPolygonsAndMultipointsKeepThePointsZWhenNoZFieldIsChosen()
        Dim dsIn As DatasetHandle = Layer("ptz.gpkg", wkbGeometryType.wkbPoint25D,
            "POINT Z (0 0 1)|id=1|o=3", "POINT Z (4 0 2)|id=1|o=1", "POINT Z (4 4 3)|id=1|o=2", "POINT Z (9 9 0)|id=2|o=1", "POINT Z (8 8 0)|id=2|o=2")
        Dim none As String = StringDecoder.Decode(58030)
        ' Sorted by o, group 1 is (4 0 2), (4 4 3), (0 0 1), and the ring is closed by repeating
        ' the first point. Group 2 has only two points and gives no polygon.
        Dim rows = Written(GeometryConverter.PointsToLines(dsIn, P("poly.gpkg"), "id", "o", StringDecoder.Decode(790), none, none, ""))
        Assert.Equal("POLYGON Z ((4 0 2,4 4 3,0 0 1,4 0 2))", rows.Single()(""))
        ' Without an order field, the points keep their layer order. Each group, even the
        ' two-point one, becomes a multipoint with the points' own Z.
        rows = Written(GeometryConverter.PointsToLines(dsIn, P("multi.gpkg"), "id", "", StringDecoder.Decode(335), "", "", ""))
        Assert.Equal({"MULTIPOINT Z ((0 0 1),(4 0 2),(4 4 3))", "MULTIPOINT Z ((9 9 0),(8 8 0))"}, rows.Select(Function(r) r("")))
    End Sub

    <Fact>
    Public Sub PointsToLinesWritesNothingForAFieldThePointsLack()
        Dim dsIn As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|id=1", "POINT (1 1)|id=1")
        ' A grouping field the layer lacks gives Nothing.
        Assert.Null(GeometryConverter.PointsToLines(dsIn, P("a.shp"), "nope", "", StringDecoder.Decode(773), "", "", ""))
        ' So does a Z field the layer lacks, and neither call leaves an output file behind.
        Assert.Null(GeometryConverter.PointsToLines(dsIn, P("b.shp"), "id", "", StringDecoder.Decode(773), "height", "", ""))
        Assert.False(File.Exists(P("a.shp")) OrElse File.Exists(P("b.shp")))
    End Sub

    <Fact>
    Public Sub MultipointsToPointsGivesEachPointTheAttributesAndDropsZUnlessKept()
        Dim dsIn As DatasetHandle = Layer("mp.shp", wkbGeometryType.wkbMultiPoint25D, "MULTIPOINT Z ((1 1 5),(2 2 6))|name=a")
        ' With both flags False, the points are written in 2D, each copying the multipoint's name.
        Dim rows = Written(GeometryConverter.MultipointsToPoints(dsIn, P("p.shp"), False, False))
        Assert.Equal({"POINT (1 1) a", "POINT (2 2) a"}, rows.Select(Function(r) r("") & " " & r("name")))
    End Sub

    <Fact>
    Public Sub PolylinesToPointsAtVerticesAddsAngleAndPosition()
        Dim dsIn As DatasetHandle = Layer("pl.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,1 0,1 1)|name=a")
        ' ANGLE is measured anticlockwise from the x axis along the segment leaving each vertex,
        ' and the last vertex takes the last segment's angle. POSITION counts vertices from 1.
        Dim rows = Written(GeometryConverter.PolylinesToPoints(dsIn, P("v.shp"), "vertices", False, "", ".txt", True, True, False, False))
        Assert.Equal({"POINT (0 0) 0 1 a", "POINT (1 0) 90 2 a", "POINT (1 1) 90 3 a"},
                     rows.Select(Function(r) r("") & " " & CDbl(r("ANGLE")) & " " & r("POSITION") & " " & r("name")))
    End Sub

    <Fact>
    Public Sub PolylinesToPointsAtNodesDropsDuplicatesAndMiddleIsHalfwayAlong()
        Dim dsIn As DatasetHandle = Layer("pl.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,1 0,1 1)", "LINESTRING (1 1,1 5)")
        ' The True flag drops repeated nodes, so (1 1), an end of both lines, is written once.
        Dim rows = Written(GeometryConverter.PolylinesToPoints(dsIn, P("n.shp"), "nodes", True, "", ".txt", False, False, False, False))
        Assert.Equal({"POINT (0 0)", "POINT (1 1)", "POINT (1 5)"}, rows.Select(Function(r) r("")))
        ' The first line is 2 long, so its halfway point falls on the vertex (1 0) and takes the
        ' first segment's angle, 0. The second line is 4 long, with its halfway point at (1 3) and
        ' angle 90.
        rows = Written(GeometryConverter.PolylinesToPoints(dsIn, P("m.shp"), "Middle", False, "", ".txt", False, True, False, False))
        Assert.Equal({"POINT (1 0) 0", "POINT (1 3) 90"}, rows.Select(Function(r) r("") & " " & CDbl(r("ANGLE"))))
        ' A placement word the worker does not accept gives Nothing.
        Assert.Null(GeometryConverter.PolylinesToPoints(dsIn, P("x.shp"), "ends", False, "", ".txt", False, False, False, False))
    End Sub

    <Fact>
    Public Sub ExplodeMultipartWritesEachPartWithItsFeaturesAttributes()
        Dim dsIn As DatasetHandle = Layer("mpoly.shp", wkbGeometryType.wkbPolygon,
            "MULTIPOLYGON (((0 0,0 1,1 1,0 0)),((5 5,5 6,6 6,5 5)))|name=a", "POLYGON ((10 10,10 11,11 11,10 10))|name=b")
        ' The two-part feature a gives two rows and b gives one.
        Dim rows = Written(StateCopyModule.ExplodeMultipart(dsIn, P("parts.shp"), "ESRI Shapefile", False, ""))
        Assert.Equal({"a", "a", "b"}, rows.Select(Function(r) r("name")))
        Assert.All(rows, Sub(r) Assert.StartsWith("POLYGON ((", r("")))
        ' Each triangle has area 0.5, so the three parts sum to 1.5.
        Assert.Equal(1.5, rows.Sum(Function(r) Geometry.CreateFromWkt(r("")).Area()), 6)
    End Sub

End Class
