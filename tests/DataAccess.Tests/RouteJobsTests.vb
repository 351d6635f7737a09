Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The route and event workers (RouteToolFactory), called with the arguments the entry
''' points of CYVOVOOutRun.vb pass behind the licence gate. Route 1 runs from (0 0) at measure 0
''' to (10 10) at measure 20.
''' </summary>
Public Class RouteJobsTests
    Inherits FolderTests

    ''' <summary>An event table (no geometry) in a GeoPackage.</summary>
    Private Function Events(ByVal sName As String, ByVal ParamArray rows() As String) As DatasetHandle
        ' Every row gets an empty point in front so that it has the same "WKT|fields" form as the
        ' other items. Tables with different names, such as "ev" and "ev2", share one events.gpkg.
        Return Layer("events.gpkg\" & sName, wkbGeometryType.wkbNone, rows.Select(Function(r) "POINT EMPTY|" & r).ToArray())
    End Function

    Private Function Route() As DatasetHandle
        ' The measure here equals the distance along the route: 10 at the corner (10 0), 20 at the
        ' end.
        Return Layer("routes.shp", wkbGeometryType.wkbLineStringM, "LINESTRING M (0 0 0,10 0 10,10 10 20)|RID=1")
    End Function

    ''' <summary>Closes the worker's output and reads the named values of each row, "" the geometry.</summary>
    Private Function Rows(ByVal h As DatasetHandle, ByVal sPath As String, ByVal ParamArray sFields() As String) As String()
        Assert.NotNull(h)
        ' The layer is disposed before its dataset, and both before ReadLayer opens the file, so
        ' the rows the worker wrote are on disk when they are read.
        h.ActiveLayer.Dispose()
        h.Dataset.Dispose()
        Return ReadLayer(P(sPath)).Select(Function(r) String.Join(" ", sFields.Select(Function(s) r(s)))).ToArray()
    End Function

    ''' <summary>
    ''' On route 1, kind A runs 0-10, 10-20 and 15-30 and kind B runs 30-40; route 2 has one A
    ''' event, 0-5.
    ''' </summary>
    Private ReadOnly _events() As String = {"RID=1|KIND=A|F=0|T=10", "RID=1|KIND=A|F=10|T=20", "RID=1|KIND=A|F=15|T=30", "RID=1|KIND=B|F=30|T=40", "RID=2|KIND=A|F=0|T=5"}

    <Fact>
    Public Sub ConcatenateJoinsEventsThatMeetEndToStart()
        Dim h As DatasetHandle = RouteToolFactory.ConcatenateEvents(Events("ev", _events), P("out.gpkg\c"), "RID", "F", "T", "KIND")
        ' 0-10 and 10-20 meet end to start and become 0-20. 15-30 overlaps instead of meeting, so
        ' it stays apart; B is another kind.
        Assert.Equal({"1 0 20 A", "1 15 30 A", "1 30 40 B", "2 0 5 A"}, Rows(h, "out.gpkg\c", "RID", "F", "T", "KIND"))
    End Sub

    <Fact>
    Public Sub DissolveMergesOverlappingEvents()
        Dim h As DatasetHandle = RouteToolFactory.DissolveEvents(Events("ev", _events), P("out.gpkg\d"), "RID", "F", "T", "KIND")
        ' Dissolve also merges overlaps, so 0-10, 10-20 and 15-30 become one event, 0-30.
        Assert.Equal({"1 0 30 A", "1 30 40 B", "2 0 5 A"}, Rows(h, "out.gpkg\d", "RID", "F", "T", "KIND"))
    End Sub

    <Fact>
    Public Sub FeaturesFromEventsPlacesLineAndPointEventsOnTheirRoute()
        Dim oRoute As DatasetHandle = Route()
        Dim ev As DatasetHandle = Events("ev", "RID=1|F=5|T=15|NAME=a", "RID=9|F=0|T=1|NAME=b")
        Dim h As DatasetHandle = RouteToolFactory.ReconstructEventsFromRouteEvents(oRoute, ev, P("lines.shp"), "RID", "polyline", "RID", "F", "T")
        ' Measures 5 to 15 run from (5 0) through the corner to (10 5). Route 9 does not exist, so
        ' event b is written with an empty geometry but keeps its name.
        Assert.Equal({"LINESTRING M (5 0 5,10 0 10,10 5 15) a", " b"}, Rows(h, "lines.shp", "", "NAME"))
        h = RouteToolFactory.ReconstructEventsFromRouteEvents(oRoute, ev, P("points.shp"), "RID", "Point", "RID", "F", "")
        ' With an empty to-field each event is a point at its from-measure, 5.
        Assert.Equal({"POINT M (5 0 5) a", " b"}, Rows(h, "points.shp", "", "NAME"))
    End Sub

    <Fact>
    Public Sub LocatePointsKeepsThoseWithinTheTolerance()
        Dim pts As DatasetHandle = Layer("pts.shp", wkbGeometryType.wkbPoint, "POINT (5 1)|NAME=near", "POINT (11 15)|NAME=far", "POINT (12 8)|NAME=side")
        Dim h As DatasetHandle = RouteToolFactory.LocatePointsAlongRoutes(pts, Route(), P("out.gpkg\located"), "RID", CSng(2), False, True, "LocateFeaturesAlongRoutes", "supplimentary_message")
        ' (5 1) lies 1 from the route at measure 5. (12 8) lies exactly 2, the tolerance, from (10
        ' 8) at measure 18 and is kept. (11 15) lies about 5.1 beyond the end and is dropped.
        Assert.Equal({"POINT M (5 0 5) 1 5 near", "POINT M (10 8 18) 1 18 side"}, Rows(h, "out.gpkg\located", "", "RID", "MEAS", "NAME"))
    End Sub

    <Fact>
    Public Sub LocateLinesGivesTheStretchAlongTheRouteButNotACrossing()
        Dim lines As DatasetHandle = Layer("lines.shp", wkbGeometryType.wkbLineString, "LINESTRING (2 0.5,8 0.5)|NAME=along", "LINESTRING (5 -3,5 3)|NAME=across")
        Dim h As DatasetHandle = RouteToolFactory.LocateLinesAlongRoutes(lines, Route(), P("out.gpkg\l"), "RID", 1.0, True, False, "LocateFeaturesAlongRoutes", "supplimentary_message")
        ' The parallel line lies 0.5 off the route, within 1, and covers measures 2 to 8; the
        ' crossing line meets the route at a single point and gives no row.
        Assert.Equal({"1 2 8"}, Rows(h, "out.gpkg\l", "RID", "FMEAS", "TMEAS"))
    End Sub

    <Fact>
    Public Sub LocatePolygonsGivesTheRouteStretchInside()
        Dim polys As DatasetHandle = Layer("polys.shp", wkbGeometryType.wkbPolygon, "POLYGON ((8 -1,12 -1,12 4,8 4,8 -1))|NAME=p")
        Dim h As DatasetHandle = RouteToolFactory.LocatePolyAlongRoutes(polys, Route(), P("out.gpkg\inside"), "RID", False, True, "LocateFeaturesAlongRoutes", "supplimentary_message")
        ' The polygon spans x 8..12 and y -1..4, so the route runs inside it from (8 0) at measure
        ' 8 to (10 4) at measure 14.
        Assert.Equal({"LINESTRING M (8 0 8,10 0 10,10 4 14) 1 8 14 p"}, Rows(h, "out.gpkg\inside", "", "RID", "FMEAS", "TMEAS", "NAME"))
    End Sub

    <Fact>
    Public Sub CalibrateInterpolatesBetweenAndExtrapolatesOnlyWhereAsked()
        Dim oRoute As DatasetHandle = Layer("plain.shp", wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0,20 0,30 0)|RID=1")
        Dim pts As DatasetHandle = Layer("cal.shp", wkbGeometryType.wkbPoint, "POINT (10 1)|RID=1|MV=150", "POINT (20 0)|RID=1|MV=200", "POINT (25 0)|RID=2|MV=999")
        Dim h As DatasetHandle = RouteToolFactory.CalibrateRoute(oRoute, pts, P("cal_out.shp"), "RID", "RID", 2.0, False, "MV", True, True, True, False, True)
        ' (10 1) lies 1 from the route and sets 150 at (10 0), and (20 0) sets 200; the RID 2
        ' point matches no route. The 5-per-unit rate is carried back to 100 at (0 0), but not
        ' forward: (30 0) keeps 30, its distance from the start.
        Assert.Equal({"LINESTRING M (0 0 100,10 0 150,20 0 200,30 0 30) 1"}, Rows(h, "cal_out.shp", "", "RID"))
    End Sub

    <Fact>
    Public Sub CreateRoutesFromCoordinatesJoinsLinesFromTheCornerAndMeasuresGaps()
        Dim lines As DatasetHandle = Layer("parts.shp", wkbGeometryType.wkbLineString, "LINESTRING (10 0,20 0)|ID=1", "LINESTRING (0 0,10 0)|ID=1", "LINESTRING (5 5,0 5)|ID=2", "LINESTRING (8 5,12 5)|ID=2")
        Dim h As DatasetHandle = RouteToolFactory.CreateRoutesFromCoordinates(lines, P("routes_c.shp"), "ID", "ll", False, "", 1000)
        ' The parts of route 1 are ordered from the lower-left (0 0); part (5 5,0 5) is reversed
        ' to start at (0 5). The 3-unit gap between x = 5 and x = 8 is not bridged, but it is
        ' counted in the measures, which jump from 5 to 8.
        Assert.Equal({"LINESTRING M (0 0 0,10 0 10,20 0 20) 1", "MULTILINESTRING M ((0 5 0,5 5 5),(8 5 8,12 5 12)) 2"}, Rows(h, "routes_c.shp", "", "ID"))
    End Sub

    <Fact>
    Public Sub CreateRoutesFromMeasuresTakesTheFromAndToFields()
        Dim lines As DatasetHandle = Layer("parts.shp", wkbGeometryType.wkbLineString, "LINESTRING (10 0,20 0)|ID=1|MF=150|MT=200", "LINESTRING (0 0,10 0)|ID=1|MF=100|MT=150")
        Dim h As DatasetHandle = RouteToolFactory.CreateRoutesFromMeasures(lines, P("routes_m.shp"), "ID", "MF", "MT")
        ' The part with MF = 100 comes first even though it is second in the input, and its
        ' vertices take their measures from MF and MT.
        Assert.Equal({"LINESTRING M (0 0 100,10 0 150,20 0 200) 1"}, Rows(h, "routes_m.shp", "", "ID"))
    End Sub

    <Fact>
    Public Sub AMissingFieldFailsBeforeAnyOutputIsWritten()
        ' The field NOPE is missing, and the event table has no T field for a polyline event, so
        ' both calls return Nothing before creating any file.
        Assert.Null(RouteToolFactory.ConcatenateEvents(Events("ev", _events), P("out.gpkg\x"), "RID", "F", "T", "NOPE"))
        Assert.Null(RouteToolFactory.ReconstructEventsFromRouteEvents(Route(), Events("ev2", "RID=1|F=5"), P("x.shp"), "RID", "polyline", "RID", "F", ""))
        Assert.False(File.Exists(P("out.gpkg")))
        Assert.False(File.Exists(P("x.shp")))
    End Sub

End Class
