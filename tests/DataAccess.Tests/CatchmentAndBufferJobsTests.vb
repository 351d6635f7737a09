Imports System.IO
Imports DataAccess
Imports GalneVio
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.23.vb, called as their entry points call them behind the
''' licence gate: delineate catchments, service area, outer boundaries, buffers without overlaps
''' (polygons, lines, points), k-means clusters.
''' </summary>
Public Class CatchmentAndBufferJobsTests
    Inherits FolderTests

    <Fact>
    Public Sub DelineateCatchmentNumbersTheSinksAndCutsTheStreamsAtBarriers()
        Dim streams() As String = {">0 10,0 5", ">5 5,0 5", ">0 5,0 0", ">20 5,20 0"}
        Dim rs = Written(DataSelectors.DelineateCatchment(Net(streams), P("c.shp"), P("s.shp"), Nothing))
        ' Links 0, 1 and 2 all drain through (0 5) to the sink (0 0), which is catchment 1. Link 3
        ' ends at its own sink (20 0), catchment 2, and the sinks are written to the second output
        ' with those numbers.
        Assert.Equal({"0 1", "1 1", "2 1", "3 2"}, Rows(rs, "LINK_ID", "CATCH_ID"))
        Assert.Equal({"POINT (0 0) 1", "POINT (20 0) 2"}, Rows(ReadLayer(P("s.shp")), "", "CATCH_ID"))

        ' The barrier lies 0.5 off link 2, (0 5)-(0 0), and lands at (0 2). The link is cut there:
        ' the upper piece and links 0 and 1 form catchment 3, with the barrier as its sink, and
        ' the lower piece stays in catchment 1. Both pieces keep LINK_ID 2, so their geometry
        ' tells them apart.
        Dim barriers As DatasetHandle = Layer("b.shp", wkbGeometryType.wkbPoint, "POINT (0.5 2)")
        rs = Written(DataSelectors.DelineateCatchment(Net(streams), P("cb.shp"), P("sb.shp"), barriers))
        Assert.Equal({"0 3", "1 3", "LINESTRING (0 5,0 2) 3", "LINESTRING (0 2,0 0) 1", "3 2"},
                     rs.Select(Function(r) If(r("LINK_ID") = "2", r("") & " ", r("LINK_ID") & " ") & r("CATCH_ID")))
        Assert.Equal({"POINT (0 0) 1", "POINT (20 0) 2", "POINT (0 2) 3"}, Rows(ReadLayer(P("sb.shp")), "", "CATCH_ID"))
    End Sub

    <Fact>
    Public Sub ServiceAreaReachesUpToEachCentresCutOffAndAddsTheUnreachedParts()
        Dim centres As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (2 1)|cut=3", "POINT (20 9)|cut=1", "POINT (50 50)|cut=9")
        Dim roads() As String = {"0 0,10 0", "10 0,20 0", "20 0,20 10"}
        Dim rs = Written(OdMatrixSelectors.ServiceAreaCenters(Net(roads), P("sa.shp"), centres, 1.5, 5, "", Nothing, "", True))
        ' Centre (2 1) counts from (2 0) and reaches 2 left and 5 right, 7 in all. Centre (20 9)
        ' reaches 5 down and 1 up to the road's end, 6. The centre at (50 50) gets no row. Row −1
        ' holds the 30 − 13 = 17 units no centre reached.
        Assert.Equal({"0 5 7", "1 5 6", "-1 0 17"}, Rows(rs, "CENTER_ID", "CUTOFF", "LENGTH"))
        ' With cut-offs from the cut field, centre 0 reaches 2 + 3 = 5 and centre 1 reaches 1 + 1
        ' = 2. With the last argument False, no unreached row is written.
        rs = Written(OdMatrixSelectors.ServiceAreaCenters(Net(roads), P("field.shp"), centres, 1.5, 5, "cut", Nothing, "", False))
        Assert.Equal({"0 3 5", "1 1 2"}, Rows(rs, "CENTER_ID", "CUTOFF", "LENGTH"))
    End Sub

    <Fact>
    Public Sub PolygonOuterBoundaryDissolvesThePolygonsAndFillsTheHoles()
        Dim ds As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 1,0 0))", "POLYGON ((1 0,2 0,2 1,1 1,1 0))",
                                            "POLYGON ((5 0,8 0,8 3,5 3,5 0),(6 1,7 1,7 2,6 2,6 1))")
        Dim rs = Written(GeoprocessingTools2.PolygonOuterBoundary(ds, P("out.shp"), False))
        ' The touching unit squares merge into area 2 over x 0..2. The hole in the 3 x 3 square is
        ' filled, giving 9 rather than 8. The rows are sorted because output order is not
        ' asserted.
        Assert.Equal({"0 2 2", "5 8 9"}, Rows(rs, "minx", "maxx", "area").OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub BufferPolygonsNoOverlapsSplitsHalfwayBetweenNeighbours()
        Dim ds As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,2 0,2 2,0 2,0 0))|id=1|name=a", "POLYGON ((4 0,6 0,6 2,4 2,4 0))|id=2|name=b")
        Dim ring = Written(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, P("ring.shp"), 3, "id", False, "NORMAL"))
        ' Each square grown by 3 would reach into the other. The split falls at x 3, halfway
        ' across the 2-wide gap, so square 1 spans −3..3, square 2 spans 3..9, and only the id
        ' field is written.
        Assert.Equal({"1 -3 3", "2 3 9"}, Rows(ring, "id", "minx", "maxx"))
        Assert.False(ring(0).ContainsKey("name"))
        Dim merged = Written(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, P("merged.shp"), 3, "id", True, StringDecoder.Decode(75359)))
        ' The merged variant includes the 2 x 2 source polygon, adding its area 4 to the ring's. A
        ' distance of 0 returns Nothing.
        Assert.Equal(Val(Cell(ring(0), "area")) + 4, Val(Cell(merged(0), "area")), 1)
        Assert.Null(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, P("zero.shp"), 0, "id", False, "NORMAL"))
    End Sub

    <Fact>
    Public Sub BufferPolylinesNoOverlapsTakesEachLinesDistanceFromItsField()
        Dim ds As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)|pid=a|d=3.0", "LINESTRING (0 2,10 2)|pid=b|d=1.0")
        Dim rs = Written(GeoprocessingTools2.BufferPolylinesNoOverlaps(ds, P("f.shp"), "pid", 0, "d", "NORMAL"))
        ' Line a at y 0 with distance 3 and line b at y 2 with distance 1 meet at y 1, so a spans
        ' −3..1 and b spans 1..3. A fixed 0.5 leaves both bands whole.
        Assert.Equal({"a -3 1", "b 1 3"}, rs.Select(Function(r) r("pid") & " " & Cell(r, "miny") & " " & Cell(r, "maxy")))
        rs = Written(GeoprocessingTools2.BufferPolylinesNoOverlaps(ds, P("fixed.shp"), "pid", 0.5, "", "NORMAL"))
        Assert.Equal({"-0.5 0.5", "1.5 2.5"}, Rows(rs, "miny", "maxy"))
    End Sub

    <Fact>
    Public Sub BufferPointsNoOverlapsCutsEachBufferToItsVoronoiCell()
        Dim ds As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|name=p", "POINT (2 0)|name=q", "POINT (10 0)|name=r")
        Dim rs = Written(GeoprocessingTools2.BufferPointsNoOverlaps(ds, P("out.shp"), 2))
        ' The bisectors x 1 and x 6 cut the 2-unit buffers: p spans −2..1, q spans 1..4, and r
        ' keeps its full 8..12.
        Assert.Equal({"p -2 1", "q 1 4", "r 8 12"}, rs.Select(Function(r) r("name") & " " & Cell(r, "minx") & " " & Cell(r, "maxx")))
    End Sub

    <Fact>
    Public Sub KMeansGroupsThePointsAndWritesTheCentres()
        Dim ds As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|n=1", "POINT (10 10)|n=2", "POINT (1 0)|n=3", "POINT (11 10)|n=4", "POINT (0 2)|n=5", "POINT (10 12)|n=6")
        Dim rs = Written(KeyValueSelectors.PointsKMeansClusters(ds, P("k.shp"), 2, P("c.shp")))
        ' The points near (10 10) form cluster 1 and those near the origin cluster 2. The centres
        ' are the means, (31/3, 32/3) ≈ (10.33, 10.67) and (1/3, 2/3) ≈ (0.33, 0.67), with 3
        ' points each.
        Assert.Equal({"1 2", "2 1", "3 2", "4 1", "5 2", "6 1"}, Rows(rs, "n", "CLUSTER_ID"))
        Assert.Equal({"1 3 10.33 10.67", "2 3 0.33 0.67"}, Rows(ReadLayer(P("c.shp")), "CLUSTER_ID", "N_POINTS", "minx", "miny"))
        ' Ten clusters over six points still give six distinct clusters, and a blank centres path
        ' writes no centres file. k = 0 returns Nothing.
        rs = Written(KeyValueSelectors.PointsKMeansClusters(ds, P("many.shp"), 10, " "))
        Assert.Equal(6, rs.Select(Function(r) r("CLUSTER_ID")).Distinct().Count())
        Assert.False(File.Exists(P(" ")))
        Assert.Null(KeyValueSelectors.PointsKMeansClusters(ds, P("none.shp"), 0, ""))
    End Sub

End Class
