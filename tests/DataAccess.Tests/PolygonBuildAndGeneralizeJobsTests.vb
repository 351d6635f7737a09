Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.19.vb: clean and build polygons, centerlines, aggregate,
''' concave hull, densify and generalize polygons, called as their entry points call them behind
''' the licence gate.
''' </summary>
Public Class PolygonBuildAndGeneralizeJobsTests
    Inherits FolderTests

    Private Shared Function Square(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "POLYGON(({0} {1},{2} {1},{2} {3},{0} {3},{0} {1}))", x0, y0, x1, y1)
    End Function

    <Fact>
    Public Sub CleanPolygonsResolvesOverlapsBySortFieldAndSnapsWithinFuzzy()
        Dim hIn As DatasetHandle = Layer("c.shp", wkbGeometryType.wkbPolygon, Square(0, 0, 10, 10) & "|PRIO=2",
                                         Square(5, 0, 15, 10) & "|PRIO=1", Square(15.05, 0, 25, 10) & "|PRIO=3")
        Dim rows = Written(GeoprocessingTools.CleanPolygonsV3(hIn, P("clean.shp"), 0.1, P("over.shp"), "PRIO", "26"))
        hIn.Dataset.Dispose()
        ' The lowest PRIO keeps the shared area; the third square's near vertices move onto the second's.
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) r("PRIO")).ToArray())
        Assert.Equal({100.0, 50.0, 100.0}, rows.Select(Function(r) Math.Round(Geom(r).Area(), 6)).ToArray())
        Dim over = ReadLayer(P("over.shp"))
        Assert.Equal("2", over.Single()("PRIO"))
        Assert.Equal(50.0, Geom(over(0)).Area(), 6)
        ' An overlaps output that exists already is not overwritten.
        hIn = DatasetHandle.OpenDataset(P("c.shp"), "")
        Assert.Null(GeoprocessingTools.CleanPolygonsV3(hIn, P("clean2.shp"), 0.1, P("over.shp"), "", "26"))
        hIn.Dataset.Dispose()
        Assert.False(File.Exists(P("clean2.shp")))
    End Sub

    <Fact>
    Public Sub BuildPolygonsClosesGapsNodesCrossingArcsAndTakesLabels()
        Dim hIn As DatasetHandle = Layer("arcs.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,10 0,10 10)",
                                         "LINESTRING(10 10.05,0 10,0 0)", "LINESTRING(5 -1,5 11)")
        Dim hLabels As DatasetHandle = Layer("labels.shp", wkbGeometryType.wkbPoint, "POINT(2 5)|NAME=west")
        Dim rows = Written(GeoprocessingTools.ConstructPolygons2(hIn, P("built.shp"), 0.1, hLabels, True, "26"))
        hIn.Dataset.Dispose()
        hLabels.Dataset.Dispose()
        Assert.Equal(2, rows.Count)
        Assert.All(rows, Sub(r) Assert.Equal(50.0, Geom(r).Area(), 6))
        Dim west = rows.Single(Function(r) r("NAME") = "west")
        Assert.True(Geom(west).Contains(Geometry.CreateFromWkt("POINT(2 5)")))
    End Sub

    <Fact>
    Public Sub CreateCenterlinesDrawsTheMidlineInsideAndBetweenPolygons()
        Dim hIn As DatasetHandle = Layer("r.gpkg", wkbGeometryType.wkbMultiPolygon,
            "MULTIPOLYGON(((0 0,100 0,100 10,0 10,0 0)),((0 20,100 20,100 30,0 30,0 20)))|ID=7")
        ' Inside: one feature for the polygon, the corner branches pruned.
        Dim rows = Written(GeoprocessingTools.CreateCenterlines(hIn, P("in.gpkg"), 20, 1, "1"))
        Dim g As Geometry = Geom(rows.Single())
        Assert.Equal("7", rows(0)("ID"))
        Assert.Equal(2, g.GetGeometryCount())
        Assert.InRange(g.Length(), 170, 190)
        ' Single: one feature per part.
        rows = Written(PolygonTools.PolygonToCenterlineV3(hIn, P("parts.gpkg"), 20, 1))
        Assert.Equal(2, rows.Count)
        Assert.InRange(Geom(rows(1)).Distance(Geometry.CreateFromWkt("POINT(50 25)")), 0, 0.01)
        ' Outside: the line midway between the parts, 10 wide.
        rows = Written(GeoprocessingTools.CreateCenterlines(hIn, P("out.gpkg"), 20, 1, "2"))
        g = Geom(rows.Single())
        Assert.InRange(g.Length(), 80, 100)
        Assert.InRange(g.Distance(Geometry.CreateFromWkt("LINESTRING(0 15,100 15)")), 0, 0.01)
        Assert.InRange(g.Buffer(0.01).Intersection(Geometry.CreateFromWkt("LINESTRING(0 15,100 15)")).Length(), 80, 100)
        ' A width range the polygons are not in gives no lines.
        rows = Written(GeoprocessingTools.CreateCenterlines(hIn, P("none.gpkg"), 5, 1, "1"))
        hIn.Dataset.Dispose()
        Assert.Empty(rows)
    End Sub

    <Fact>
    Public Sub AggregatePolygonsMergesAcrossGapsAndFillsSmallHoles()
        Dim items = {Square(0, 0, 10, 3), Square(0, 7, 10, 10), Square(0, 3.5, 3, 6.5), Square(7, 3.5, 10, 6.5), Square(12, 0, 15, 10)}
        Dim hIn As DatasetHandle = Layer("a.shp", wkbGeometryType.wkbPolygon, items)
        ' Gaps of 0.5 close, the 2 wide one stays; the 4 x 4 hole (0.0016 ha) is larger than 0.001 ha.
        Dim rows = Written(GeoprocessingTools.AggregatePolygons(hIn, P("agg.shp"), 1, 0.001))
        Assert.Equal(2, rows.Count)
        Dim g As Geometry = rows.Select(AddressOf Geom).OrderBy(Function(x) x.Area()).Last()
        Assert.Equal(2, g.GetGeometryCount())
        Assert.InRange(g.Area(), 83.5, 84.5)
        rows = Written(GeoprocessingTools.AggregatePolygons(hIn, P("filled.shp"), 1, 0.002))
        g = rows.Select(AddressOf Geom).OrderBy(Function(x) x.Area()).Last()
        Assert.Equal(1, g.GetGeometryCount())
        Assert.InRange(g.Area(), 99.5, 100.5)
        ' A distance of 3 bridges the wide gap too.
        Assert.Single(Written(GeoprocessingTools.AggregatePolygons(hIn, P("wide.shp"), 3, 0)))
        hIn.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub CreateConcaveHullLeavesOutTheNotchAndCoversEveryPoint()
        Dim pts As New List(Of String)
        For x As Integer = 0 To 4
            For y As Integer = 0 To 4
                If x <> 2 OrElse y < 2 Then pts.Add(String.Format("POINT({0} {1})", x, y))
            Next
        Next
        Dim hIn As DatasetHandle = Layer("u.shp", wkbGeometryType.wkbPoint, pts.ToArray())
        Dim g As Geometry = Geom(Written(GeoprocessingTools.CreateConcaveHull(hIn, P("hull.shp"), 1.5)).Single())
        Assert.False(g.Contains(Geometry.CreateFromWkt("POINT(2 3)")))
        Assert.All(pts, Sub(s) Assert.True(g.Intersects(Geometry.CreateFromWkt(s))))
        ' No distance: the longest link of the points (1) is taken, the notch still left out.
        g = Geom(Written(GeoprocessingTools.CreateConcaveHull(hIn, P("hull0.shp"), 0)).Single())
        hIn.Dataset.Dispose()
        Assert.False(g.Contains(Geometry.CreateFromWkt("POINT(2 3)")))
        ' Points in a line make no hull.
        hIn = Layer("line.shp", wkbGeometryType.wkbPoint, "POINT(0 0)", "POINT(1 1)", "POINT(2 2)")
        Assert.Null(GeoprocessingTools.CreateConcaveHull(hIn, P("none.shp"), 1))
        hIn.Dataset.Dispose()
    End Sub

    <Fact>
    Public Sub DensifyPolygonsCutsLongSidesAndKeepsAttributes()
        Dim hIn As DatasetHandle = Layer("d.shp", wkbGeometryType.wkbPolygon, Square(0, 0, 10, 10) & "|ID=4")
        Dim rows = Written(GeoprocessingTools.DensifyPolygons(hIn, P("dens.shp"), 5, False))
        hIn.Dataset.Dispose()
        Assert.Equal("POLYGON ((0 0,0 5,0 10,5 10,10 10,10 5,10 0,5 0,0 0))", rows.Single()(""))
        Assert.Equal("4", rows(0)("ID"))
    End Sub

    <Fact>
    Public Sub GeneralizePolygonsDropsSmallBendsAndCollapsedHoles()
        Dim hIn As DatasetHandle = Layer("g.gpkg", wkbGeometryType.wkbPolygon,
            "POLYGON((0 0,5 0.2,10 0,10 10,0 10,0 0),(4 4,4.5 4,4.5 4.5,4 4))", "POLYGON((20 0,20.5 0,20.5 0.5,20 0))")
        Dim rows = Written(PolygonTools.DensifyPolygonsV3(hIn, P("gen.gpkg"), 1, True))
        hIn.Dataset.Dispose()
        Assert.Equal("POLYGON ((0 0,10 0,10 10,0 10,0 0))", rows(0)(""))
        ' An outer ring smaller than the tolerance keeps its vertices.
        Assert.Equal("POLYGON ((20 0,20.5 0.0,20.5 0.5,20 0))", rows(1)(""))
    End Sub

End Class
