Imports System.IO
Imports DataAccess
Imports MelroDor.CommonConstants
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' The workers behind CYVOVOOutRun.18.vb (eliminate, adjacency, polygons to lines,
''' characteristics, clean gaps, fill holes, dissolve), called as their entry points call them.
''' </summary>
Public Class EliminateAndDissolveJobsTests
    Inherits FolderTests

    ' A 10 x 10 square, a long strip (area 150) along its right side below y = 5 and a small
    ' square (area 20) above the strip: it borders A over 5 and B over 4.
    Private ReadOnly ThreeParcels As String() = {
        "POLYGON((0 0,10 0,10 10,0 10,0 0))|id=1|name=a|kind=y",
        "POLYGON((10 0,40 0,40 5,10 5,10 0))|id=2|name=b|kind=x",
        "POLYGON((10 5,14 5,14 10,10 10,10 5))|id=3|name=s|kind=x"}

    ''' <summary>"field area" of each row, e.g. "a 100".</summary>
    Private Shared Function Areas(ByVal rows As List(Of Dictionary(Of String, String)), ByVal sField As String) As String()
        ' Areas are rounded to 6 decimals, so float noise from the overlay does not change the
        ' text; for example, 100.0000000001 still reads a 100.
        Return rows.Select(Function(r) r(sField) & " " & Math.Round(Geometry.CreateFromWkt(r("")).Area(), 6)).ToArray()
    End Function

    <Fact>
    Public Sub EliminateMergesTheSmallestPolygonIntoTheLargestNeighbour()
        ' Only the small square s (area 20) is eliminated. Of its neighbours, b (150) is larger
        ' than a (100), so s joins b and b becomes 170.
        Dim rows = Written(GeoprocessingTools.General_EliminateGapOrIsland(Poly("in.shp", ThreeParcels), P("out.shp"),
                           s_AREA_SMALLEST_PERC, s_LARGEST_AREA, "", 0.3, "", ""))
        Assert.Equal({"a 100", "b 170"}, Areas(rows, "name"))
    End Sub

    <Fact>
    Public Sub EliminateByBorderPrefersTheJoinFieldAndRefusesABadExpression()
        Dim h = Poly("in.shp", ThreeParcels)
        ' s is picked by the attribute clause. Its border with a is 5 long and with b only 4, so
        ' it joins a, giving a 120 and b 150.
        Dim rows = Written(GeoprocessingTools.General_EliminateGapOrIsland(h, P("border.shp"),
                           s_SELECT_BY_ATTRIBUTES, "largestcommonborder", "name = 's'", 0, "", ""))
        Assert.Equal({"a 120", "b 150"}, Areas(rows, "name"))
        ' With the join field kind, s (kind x) goes to b, which shares its kind, even though its
        ' longer border is with a.
        rows = Written(GeoprocessingTools.General_EliminateGapOrIsland(h, P("join.shp"),
                       s_PERIM_SMALLEST_PERC, s_LARGEST_COMMON_BOR, "", 0.2, "kind", ""))
        Assert.Equal({"a 100", "b 170"}, Areas(rows, "name"))
        ' A clause naming a missing field returns Nothing.
        Assert.Null(GeoprocessingTools.General_EliminateGapOrIsland(h, P("bad.shp"),
                    s_SELECT_BY_ATTRIBUTES, s_LARGEST_AREA, "nofield = 1", 0, "", ""))
    End Sub

    <Fact>
    Public Sub AdjacencyListsPairsSharingABorderButNotACorner()
        Dim h = Poly("in.shp", ThreeParcels.Concat({"POLYGON((40 5,45 5,45 10,40 10,40 5))|id=4|name=d|kind=z"}).ToArray())
        ' d touches b only at the corner (40 5), so it forms no pair. The other pairs share edges
        ' of 5 (a–b and a–s along x 10) and 4 (b–s along y 5 from x 10 to 14).
        Dim rows = Written(GeoprocessingTools.General_PolygonAdjacency(h, P("adj.shp"), "id", ""))
        Assert.Equal({"1 2 5", "1 3 5", "2 3 4"}, rows.Select(Function(r) r("POLY_1") & " " & r("POLY_2") & " " & CDbl(r("LENGTH"))))
    End Sub

    <Fact>
    Public Sub PolygonsToLinesWriteEachBoundaryOnceWithSidesAndLabels()
        ' B's left side lies 0.05 off A's right side; a fuzzy tolerance of 0.1 joins them.
        Dim h = Poly("in.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|name=a", "POLYGON((10.05 0,20 0,20 10,10.05 10,10.05 0))|name=b")
        ' After snapping, the shared side becomes one line with a polygon on each side, while
        ' outer boundaries have an empty side that sorts first, giving " a" and " b". The total of
        ' 70 is the perimeters, 80 after snapping, less one copy of the shared 10.
        Dim rows = Written(GeoprocessingTools.General_PolygonToPolyline(h, P("arcs.shp"), 0.1, P("labels.shp"), "name", ""))
        Assert.Equal({" a", " b", "a b"}, rows.Select(Function(r) String.Join(" ", {r("LEFT_POLY"), r("RIGHT_POLY")}.OrderBy(Function(s) s))).OrderBy(Function(s) s))
        Assert.Equal(70, rows.Sum(Function(r) Geometry.CreateFromWkt(r("")).Length()), 6)
        ' Each polygon gets one label point carrying its name, and a's point must lie inside a.
        Dim labels = ReadLayer(P("labels.shp"))
        Assert.Equal({"a", "b"}, labels.Select(Function(r) r("name")))
        Assert.True(Geometry.CreateFromWkt("POLYGON((0 0,10 0,10 10,0 10,0 0))").Contains(Geometry.CreateFromWkt(labels(0)(""))))
    End Sub

    <Fact>
    Public Sub CharacteristicsOfASquare()
        Dim rows = Written(PolygonTools.General_PolygonCharacteristics(Poly("in.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|id=1"),
                           P("out.shp"), True, True, 4))
        ' For the 10 x 10 square, compactness is 4π·100/40² = π/4 ≈ 0.7854, depth is 5 from the
        ' centre to a side, and fractal is 1. CStr(CDbl(...)) normalises the written number text.
        Assert.Equal({"1", "100", "40", "0.7854", "5", "1"}, {"id", "AREA", "PERIMETER", "COMPACT", "DEPTH", "FRACTAL"}.Select(Function(s) CStr(CDbl(rows(0)(s)))))
    End Sub

    <Fact>
    Public Sub CleanGapsClosesAGapBetweenPolygonsButNotAHoleOfOne()
        ' A 2-wide gap between A and B, closed by C above and D below; C has a hole of its own.
        Dim h = Poly("in.shp", "POLYGON((0 0,9 0,9 10,0 10,0 0))|name=a", "POLYGON((11 0,20 0,20 10,11 10,11 0))|name=b",
                      "POLYGON((0 10,20 10,20 20,0 20,0 10),(5 15,6 15,6 16,5 16,5 15))|name=c", "POLYGON((0 -5,20 -5,20 0,0 0,0 -5))|name=d")
        ' The 2 x 10 gap between a and b (area 20), enclosed by all four polygons, goes to a (90 →
        ' 110). c's 1 x 1 hole stays a hole, leaving c at 200 − 1 = 199.
        Dim rows = Written(GeoprocessingTools.General_CleanGaps(h, P("out.shp"), 0, False, "P"))
        Assert.Equal({"a 110", "b 90", "c 199", "d 100"}, Areas(rows, "name"))
    End Sub

    <Fact>
    Public Sub CleanGapsWithCleaningLeavesOverlapsToTheFirstAndRefusesLines()
        Dim h = Poly("in.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|name=a", "POLYGON((9 0,20 0,20 10,9 10,9 0))|name=b")
        ' a and b overlap in a 1 x 10 strip. a keeps the strip (100) and b is cut back from 110 to
        ' 100. A line layer returns Nothing.
        Dim rows = Written(GeoprocessingTools.General_CleanGaps(h, P("out.shp"), 0.01, True, "P"))
        Assert.Equal({"a 100", "b 100"}, Areas(rows, "name"))
        Dim lines = Layer("l.shp", wkbGeometryType.wkbLineString, "LINESTRING(0 0,1 1)")
        Assert.Null(GeoprocessingTools.General_CleanGaps(lines, P("bad.shp"), 0, False, "P"))
    End Sub

    <Fact>
    Public Sub FillHolesRemovesOnlyHolesBelowTheTolerance()
        Dim h = Poly("in.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0),(1 1,2 1,2 2,1 2,1 1),(5 5,7 5,7 7,5 7,5 5))|name=a")
        ' The holes have areas 1 and 4. A tolerance of 2 fills only the first (100 − 4 = 96), and
        ' a huge tolerance fills both.
        Assert.Equal({"a 96"}, Areas(Written(PolygonTools.General_FillPolygonHoles(h, P("some.shp"), 2, "")), "name"))
        Assert.Equal({"a 100"}, Areas(Written(PolygonTools.General_FillPolygonHoles(h, P("all.shp"), 999999999999999.0, "")), "name"))
    End Sub

    <Fact>
    Public Sub DissolveByFieldWithStatisticsAsSingleOrMultipart()
        Dim h = Poly("in.shp", "POLYGON((0 0,10 0,10 10,0 10,0 0))|kind=x|v=1", "POLYGON((10 0,20 0,20 10,10 10,10 0))|kind=x|v=3",
                      "POLYGON((30 0,31 0,31 1,30 1,30 0))|kind=y|v=5", "POLYGON((40 0,41 0,41 1,40 1,40 0))|kind=y|v=7")
        ' The two touching x squares merge into area 200 with SUM_v 1 + 3 = 4. The two separate y
        ' squares form one multipart feature of area 2 with 5 + 7 = 12, while single-part output
        ' keeps them as two features of area 1.
        Dim rows = Written(PolygonTools.General_DissolvePolygons(h, P("multi.shp"), "kind,", "v,52252,", True))
        Assert.Equal({"x 200 4", "y 2 12"}, rows.Select(Function(r) Areas({r}.ToList(), "kind")(0) & " " & CDbl(r("SUM_v"))))
        rows = Written(PolygonTools.General_DissolvePolygons(h, P("single.shp"), "kind,", "", False))
        Assert.Equal({"x 200", "y 1", "y 1"}, Areas(rows, "kind"))
    End Sub

End Class
