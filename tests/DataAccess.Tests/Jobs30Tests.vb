Imports System.IO
Imports DataAccess
Imports GalneVio
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.23.vb (issue 30), called as their entry points call them behind the
''' licence gate: delineate catchments, service area, outer boundaries, buffers without overlaps
''' (polygons, lines, points), k-means clusters.
''' </summary>
Public Class Jobs30Tests
    Private ReadOnly _dir As String = NewFolder()

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(_dir, sName)
    End Function

    ''' <summary>Links "x y,x y" two-way (">x y,x y" one way, as streams run), cost = length, read back from a network file.</summary>
    Private Function Net(ByVal ParamArray links() As String) As Network
        Return NetworkOf(_dir, links)
    End Function

    ''' <summary>"field field ..." of each row; "" is the geometry's WKT, "minx"/"maxx"/"miny"/"maxy"/"area" its extent and area.</summary>
    Private Shared Function Rows(ByVal rs As List(Of Dictionary(Of String, String)), ByVal ParamArray fields() As String) As String()
        Return rs.Select(Function(r) String.Join(" ", fields.Select(Function(f) Cell(r, f)))).ToArray()
    End Function

    Private Shared Function Cell(ByVal r As Dictionary(Of String, String), ByVal f As String) As String
        If r.ContainsKey(f) Then Return If(f = "", r(f), Val(r(f)).ToString(Globalization.CultureInfo.InvariantCulture))
        Dim g As Geometry = Geometry.CreateFromWkt(r(""))
        Dim e As New OSGeo.OGR.Envelope()
        g.GetEnvelope(e)
        Dim v As Double = If(f = "minx", e.MinX, If(f = "maxx", e.MaxX, If(f = "miny", e.MinY, If(f = "maxy", e.MaxY, g.Area()))))
        Return Math.Round(v, 2).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub DelineateCatchmentNumbersTheSinksAndCutsTheStreamsAtBarriers()
        Dim streams() As String = {">0 10,0 5", ">5 5,0 5", ">0 5,0 0", ">20 5,20 0"}
        Dim rs = Written(DataSelectors.DelineateCatchment(Net(streams), Out("c.shp"), Out("s.shp"), Nothing))
        Assert.Equal({"0 1", "1 1", "2 1", "3 2"}, Rows(rs, "LINK_ID", "CATCH_ID"))
        Assert.Equal({"POINT (0 0) 1", "POINT (20 0) 2"}, Rows(ReadLayer(Out("s.shp")), "", "CATCH_ID"))

        Dim barriers As DatasetHandle = OpenLayer(Out("b.shp"), wkbGeometryType.wkbPoint, "POINT (0.5 2)")
        rs = Written(DataSelectors.DelineateCatchment(Net(streams), Out("cb.shp"), Out("sb.shp"), barriers))
        Assert.Equal({"0 3", "1 3", "LINESTRING (0 5,0 2) 3", "LINESTRING (0 2,0 0) 1", "3 2"},
                     rs.Select(Function(r) If(r("LINK_ID") = "2", r("") & " ", r("LINK_ID") & " ") & r("CATCH_ID")))
        Assert.Equal({"POINT (0 0) 1", "POINT (20 0) 2", "POINT (0 2) 3"}, Rows(ReadLayer(Out("sb.shp")), "", "CATCH_ID"))
    End Sub

    <Fact>
    Public Sub ServiceAreaReachesUpToEachCentresCutOffAndAddsTheUnreachedParts()
        Dim centres As DatasetHandle = OpenLayer(Out("p.shp"), wkbGeometryType.wkbPoint, "POINT (2 1)|cut=3", "POINT (20 9)|cut=1", "POINT (50 50)|cut=9")
        Dim roads() As String = {"0 0,10 0", "10 0,20 0", "20 0,20 10"}
        Dim rs = Written(OdMatrixSelectors.ServiceAreaCenters(Net(roads), Out("sa.shp"), centres, 1.5, 5, "", Nothing, "", True))
        Assert.Equal({"0 5 7", "1 5 6", "-1 0 17"}, Rows(rs, "CENTER_ID", "CUTOFF", "LENGTH"))
        rs = Written(OdMatrixSelectors.ServiceAreaCenters(Net(roads), Out("field.shp"), centres, 1.5, 5, "cut", Nothing, "", False))
        Assert.Equal({"0 3 5", "1 1 2"}, Rows(rs, "CENTER_ID", "CUTOFF", "LENGTH"))
    End Sub

    <Fact>
    Public Sub PolygonOuterBoundaryDissolvesThePolygonsAndFillsTheHoles()
        Dim ds As DatasetHandle = OpenLayer(Out("in.shp"), wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 1,0 0))", "POLYGON ((1 0,2 0,2 1,1 1,1 0))",
                                            "POLYGON ((5 0,8 0,8 3,5 3,5 0),(6 1,7 1,7 2,6 2,6 1))")
        Dim rs = Written(GeoprocessingTools2.PolygonOuterBoundary(ds, Out("out.shp"), False))
        Assert.Equal({"0 2 2", "5 8 9"}, Rows(rs, "minx", "maxx", "area").OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub BufferPolygonsNoOverlapsSplitsHalfwayBetweenNeighbours()
        Dim ds As DatasetHandle = OpenLayer(Out("in.shp"), wkbGeometryType.wkbPolygon, "POLYGON ((0 0,2 0,2 2,0 2,0 0))|id=1|name=a", "POLYGON ((4 0,6 0,6 2,4 2,4 0))|id=2|name=b")
        Dim ring = Written(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, Out("ring.shp"), 3, "id", False, "NORMAL"))
        Assert.Equal({"1 -3 3", "2 3 9"}, Rows(ring, "id", "minx", "maxx"))
        Assert.False(ring(0).ContainsKey("name"))
        Dim merged = Written(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, Out("merged.shp"), 3, "id", True, StringDecoder.Decode(75359)))
        Assert.Equal(Val(Cell(ring(0), "area")) + 4, Val(Cell(merged(0), "area")), 1)
        Assert.Null(GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, Out("zero.shp"), 0, "id", False, "NORMAL"))
    End Sub

    <Fact>
    Public Sub BufferPolylinesNoOverlapsTakesEachLinesDistanceFromItsField()
        Dim ds As DatasetHandle = OpenLayer(Out("in.shp"), wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)|pid=a|d=3.0", "LINESTRING (0 2,10 2)|pid=b|d=1.0")
        Dim rs = Written(GeoprocessingTools2.BufferPolylinesNoOverlaps(ds, Out("f.shp"), "pid", 0, "d", "NORMAL"))
        Assert.Equal({"a -3 1", "b 1 3"}, rs.Select(Function(r) r("pid") & " " & Cell(r, "miny") & " " & Cell(r, "maxy")))
        rs = Written(GeoprocessingTools2.BufferPolylinesNoOverlaps(ds, Out("fixed.shp"), "pid", 0.5, "", "NORMAL"))
        Assert.Equal({"-0.5 0.5", "1.5 2.5"}, Rows(rs, "miny", "maxy"))
    End Sub

    <Fact>
    Public Sub BufferPointsNoOverlapsCutsEachBufferToItsVoronoiCell()
        Dim ds As DatasetHandle = OpenLayer(Out("in.shp"), wkbGeometryType.wkbPoint, "POINT (0 0)|name=p", "POINT (2 0)|name=q", "POINT (10 0)|name=r")
        Dim rs = Written(GeoprocessingTools2.BufferPointsNoOverlaps(ds, Out("out.shp"), 2))
        Assert.Equal({"p -2 1", "q 1 4", "r 8 12"}, rs.Select(Function(r) r("name") & " " & Cell(r, "minx") & " " & Cell(r, "maxx")))
    End Sub

    <Fact>
    Public Sub KMeansGroupsThePointsAndWritesTheCentres()
        Dim ds As DatasetHandle = OpenLayer(Out("in.shp"), wkbGeometryType.wkbPoint, "POINT (0 0)|n=1", "POINT (10 10)|n=2", "POINT (1 0)|n=3", "POINT (11 10)|n=4", "POINT (0 2)|n=5", "POINT (10 12)|n=6")
        Dim rs = Written(KeyValueSelectors.PointsKMeansClusters(ds, Out("k.shp"), 2, Out("c.shp")))
        Assert.Equal({"1 2", "2 1", "3 2", "4 1", "5 2", "6 1"}, Rows(rs, "n", "CLUSTER_ID"))
        Assert.Equal({"1 3 10.33 10.67", "2 3 0.33 0.67"}, Rows(ReadLayer(Out("c.shp")), "CLUSTER_ID", "N_POINTS", "minx", "miny"))
        rs = Written(KeyValueSelectors.PointsKMeansClusters(ds, Out("many.shp"), 10, " "))
        Assert.Equal(6, rs.Select(Function(r) r("CLUSTER_ID")).Distinct().Count())
        Assert.False(File.Exists(Out(" ")))
        Assert.Null(KeyValueSelectors.PointsKMeansClusters(ds, Out("none.shp"), 0, ""))
    End Sub

End Class
