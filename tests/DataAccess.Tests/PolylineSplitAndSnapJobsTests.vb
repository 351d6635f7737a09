Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.14.vb, called as their entry points call them behind the
''' licence gate: contour gaps, split and snap polylines, Z and line characteristics, flip by point.
''' </summary>
Public Class PolylineSplitAndSnapJobsTests
    Inherits FolderTests
    ''' <summary>
    ''' Input and Out share this one counter, so every layer and output in a test gets its own
    ''' number; Lines then Out in the same test give in1.shp and out2.shp, never the same number
    ''' twice.
    ''' </summary>
    Private _n As Integer

    ''' <summary>
    ''' Each item is WKT, optionally followed by "|field=value" pairs, as in "LINESTRING (0 0,10
    ''' 0)|elev=100"; the items go into a fresh in&lt;n&gt;.shp of the given geometry type.
    ''' </summary>
    Private Function Input(ByVal eType As wkbGeometryType, ByVal ParamArray items() As String) As DatasetHandle
        _n += 1
        Return Layer("in" & _n & ".shp", eType, items)
    End Function

    Private Function Lines(ByVal ParamArray items() As String) As DatasetHandle
        Return Input(wkbGeometryType.wkbLineString, items)
    End Function

    ''' <summary>
    ''' Only a name is made here, nothing on disk, so a test that calls a worker twice, as the snap
    ''' and flip tests do, writes each result to its own file.
    ''' </summary>
    Private Function Out() As String
        _n += 1
        Return P("out" & _n & ".shp")
    End Function

    ''' <summary>The output's geometries as WKT, whole numbers without the ".0" GDAL may write.</summary>
    Private Shared Function Wkts(ByVal h As DatasetHandle) As String()
        ' The pattern needs a word boundary after ".0", so "10.0 0" becomes "10 0" while "0.3" and
        ' "30.05" stay as they are.
        Return Written(h).Select(Function(r) Text.RegularExpressions.Regex.Replace(r(""), "\.0\b", "")).ToArray()
    End Function

    <Fact>
    Public Sub CleanContourGapsJoinsNearestEndsOfOneElevationAndClosesRings()
        ' The ring ends at (0 0.3), 0.3 from its start and within the tolerance of 1, so (0 0) is
        ' added to close it; the ends at (30 0) and (30.5 0) are 0.5 apart at elevation 100 and
        ' are joined; the elevation-200 line starts about 0.45 from (30 0) but has another
        ' elevation, so it stays apart.
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 0,10 10,0 10,0 0.3)|elev=100", "LINESTRING (20 0,30 0)|elev=100",
                                       "LINESTRING (30.5 0,40 0)|elev=100", "LINESTRING (30.2 0.4,35 5)|elev=200")
        Dim sOut As String = Out()
        Assert.Equal({"LINESTRING (0 0,10 0,10 10,0 10,0 0.3,0 0)", "LINESTRING (20 0,30 0,30.5 0,40 0)", "LINESTRING (30.2 0.4,35 5)"},
                     Wkts(DistanceSelectors.CleanContourGaps(h, sOut, "elev", 1.0)))
        ' Each joined line keeps the elevation of the lines it came from.
        Assert.Equal({"100", "100", "200"}, ReadLayer(sOut).Select(Function(r) r("elev")))
        ' A field that the input lacks gives Nothing instead of an output.
        Assert.Null(DistanceSelectors.CleanContourGaps(h, Out(), "nofield", 1.0))
    End Sub

    <Fact>
    Public Sub SplitWithLinesCutsAtCrossingsAndSharesOrInterpolatesRuleFields()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 0)|len=10.0|fr=0|to=100|name=a")
        Dim hRef As DatasetHandle = Lines("LINESTRING (4 -1,4 1)", "LINESTRING (7 -1,7 1)")
        ' The split wizard's grid: "field/option|" and "field/option/paired field|".
        Dim rules = UpdateRuleParser.ParseUpdateRules(h, "len/ <= |fr/split/to|name/=|", "|")
        ' The reference lines cross at x = 4 and x = 7, so the 10-unit line becomes pieces of 4, 3
        ' and 3.
        Dim rows = Written(DistanceSelectors.SplitPolylinesWithLines(h, hRef, Out(), rules))
        Assert.Equal({"LINESTRING (0 0,4 0)", "LINESTRING (4 0,7 0)", "LINESTRING (7 0,10 0)"}, rows.Select(Function(r) r("")))
        ' The "len" rule shares the value 10 by length: 4, 3 and 3.
        Assert.Equal({"4", "3", "3"}, rows.Select(Function(r) CDbl(r("len")).ToString()))
        ' The paired "fr/to" fields are interpolated along the line: 0 to 100 over 10 units puts
        ' the cuts at 40 and 70.
        Assert.Equal({"0-40", "40-70", "70-100"}, rows.Select(Function(r) r("fr") & "-" & r("to")))
        Assert.All(rows, Sub(r) Assert.Equal("a", r("name")))
    End Sub

    <Fact>
    Public Sub SplitWithFeaturesCutsAtPointsWithinTheTolerance()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 0)")
        Dim hRef As DatasetHandle = Input(wkbGeometryType.wkbPoint, "POINT (3 0.2)", "POINT (6 2)")
        ' (3 0.2) lies 0.2 from the line, so the line is cut where that point projects onto it, at
        ' (3 0); (6 2) lies 2 away, beyond the 0.5 tolerance, and makes no cut.
        Assert.Equal({"LINESTRING (0 0,3 0)", "LINESTRING (3 0,10 0)"},
                     Wkts(DistanceSelectors.SplitPolylinesWithFeatures(h, hRef, Out(), 0.5, Nothing)))
    End Sub

    <Fact>
    Public Sub SnapToLinesMovesVerticesOrNodesToEdgesOrVertices()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0.2,5 0.1,10 -0.2)")
        Dim hRef As DatasetHandle = Lines("LINESTRING (0 0,10 0)")
        ' With "vertices" and "edges", each vertex within 0.5 moves to the nearest point of a
        ' reference edge, so every y becomes 0.
        Assert.Equal({"LINESTRING (0 0,5 0,10 0)"},
                     Wkts(DistanceSelectors.SnapPolylinesToLines(h, hRef, Out(), 0.5, "SnapPolylines.err", "ClosureProblems.shp", "vertices", "edges", False, True)))
        ' With "nodes" and "vertices", only the end points move, onto the reference vertices (0 0)
        ' and (10 0); the middle vertex keeps its y of 0.1.
        Assert.Equal({"LINESTRING (0 0,5 0.1,10 0)"},
                     Wkts(DistanceSelectors.SnapPolylinesToLines(h, hRef, Out(), 0.5, "SnapPolylines.err", "ClosureProblems.shp", "nodes", "vertices", False, True)))
    End Sub

    <Fact>
    Public Sub SnapEdgesTakesInReferenceVerticesAndSnapToZTakesTheirZ()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0.2,10 0.2)")
        Dim hRef As DatasetHandle = Input(wkbGeometryType.wkbLineString25D, "LINESTRING Z (0 0 5,5 0.4 9,10 0 15)")
        ' The reference vertex (5 0.4) lies 0.2 from the edge and is taken into the line; the ends
        ' snap to (0 0) and (10 0), and with the flag before last set to True the output also
        ' takes the reference Z values 5, 9 and 15.
        Assert.Equal({"LINESTRING Z (0 0 5,5 0.4 9,10 0 15)"},
                     Wkts(DistanceSelectors.SnapPolylinesToLines(h, hRef, Out(), 0.5, "SnapPolylines.err", "ClosureProblems.shp", "edges", "vertices", True, True)))
    End Sub

    <Fact>
    Public Sub SnapToPointsDropsLinesThatCollapse()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 0)", "LINESTRING (20 0,20.1 0)")
        Dim hRef As DatasetHandle = Input(wkbGeometryType.wkbPoint, "POINT (10 0.3)", "POINT (20 0.2)")
        ' The end (10 0) moves 0.3 to the point (10 0.3); (0 0) has no point within 0.5 and stays.
        ' Both ends of the second line lie within 0.5 of (20 0.2) (0.2 and about 0.22), so both
        ' move onto it and the line collapses and is dropped.
        Assert.Equal({"LINESTRING (0 0,10 0.3)"},
                     Wkts(DistanceSelectors.SnapPolylinesToFeatures(h, hRef, Out(), 0.5, "SnapPolylines.err", "ClosureProblems.shp", "vertices", False, True)))
    End Sub

    <Fact>
    Public Sub SplitPolylinesAtNodesCutsWhereLinesCrossEachOther()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 0)", "LINESTRING (5 -5,5 5)")
        ' Both lines are cut at their crossing (5 0), and each line's pieces come out in the order
        ' of the input lines.
        Assert.Equal({"LINESTRING (0 0,5 0)", "LINESTRING (5 0,10 0)", "LINESTRING (5 -5,5 0)", "LINESTRING (5 0,5 5)"},
                     Wkts(DistanceSelectors.SplitPolylines(h, Out(), DistanceSelectors.SplitCritNodes, 0, New Dictionary(Of String, String))))
    End Sub

    <Fact>
    Public Sub SplitPolylinesByVertexCountAndLengthCriteria()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,1 0,2 0,3 0,4 0,10 0)")
        ' This lambda passes Nothing in the last argument, where the node test passes an empty
        ' dictionary.
        Dim Split = Function(sCrit As String, d As Double) DistanceSelectors.SplitPolylines(h, Out(), sCrit, d, Nothing)
        ' Pieces of at most three vertices, each sharing its first vertex with the end of the
        ' piece before: 0-1-2, 2-3-4, then the rest, 4-10.
        Assert.Equal({"LINESTRING (0 0,1 0,2 0)", "LINESTRING (2 0,3 0,4 0)", "LINESTRING (4 0,10 0)"}, Wkts(Split(DistanceSelectors.SplitCritVertices, 3)))
        ' Three segments per piece: 0 to 3, then 3-4-10.
        Assert.Equal({"LINESTRING (0 0,1 0,2 0,3 0)", "LINESTRING (3 0,4 0,10 0)"}, Wkts(Split(DistanceSelectors.SplitCritSegments, 3)))
        ' Cuts every 4 units along the 10-unit line, at x = 4 and x = 8, with the last piece only
        ' 2 long.
        Assert.Equal({"LINESTRING (0 0,1 0,2 0,3 0,4 0)", "LINESTRING (4 0,8 0)", "LINESTRING (8 0,10 0)"}, Wkts(Split(DistanceSelectors.SplitCritLengthEq, 4)))
        ' The 10-unit line comes out as two 5-unit pieces, each longer than 4, with a new vertex
        ' at x = 5.
        Assert.Equal({"LINESTRING (0 0,1 0,2 0,3 0,4 0,5 0)", "LINESTRING (5 0,10 0)"}, Wkts(Split(DistanceSelectors.SplitCritLengthGT, 4)))
        ' An unknown criterion gives Nothing; so does a length of 0 with the length criterion.
        Assert.Null(Split("bogus", 4))
        Assert.Null(Split(DistanceSelectors.SplitCritLengthEq, 0))
    End Sub

    <Fact>
    Public Sub PolylineZCharacteristicsGivesZRangeAndDirectionOrNodata()
        Dim h As DatasetHandle = Input(wkbGeometryType.wkbLineString25D, "LINESTRING Z (0 0 5.123,10 10 7.456,20 0 1)|id=1", "LINESTRING Z (0 0 1,5 5 2,0 0 1)|id=2")
        ' MAX_Z 7.456 comes back as 7.46, rounded to 2 decimals. The azimuth from (0 0) to the end
        ' (20 0) points due east, 90. The second line ends where it starts, so it has no azimuth
        ' or direction and gets -9, the last argument.
        Dim rows = Written(DistanceSelectors.PolylineZCharacteristics(h, Out(), 2, 1, -9))
        Assert.Equal({"1", "7.46", "90", "2"}, {"MIN_Z", "MAX_Z", "AZIMUTH", "DIRECTION"}.Select(Function(k) CDbl(rows(0)(k)).ToString()))
        Assert.Equal({"1", "2", "-9", "-9"}, {"MIN_Z", "MAX_Z", "AZIMUTH", "DIRECTION"}.Select(Function(k) CDbl(rows(1)(k)).ToString()))
    End Sub

    <Fact>
    Public Sub PolylineCharacteristicsGivesLengthShapeAndFractalDimension()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,3 4,6 0)|id=1")
        Dim row = Written(DistanceSelectors.PolylineCharacteristics(h, Out(), 2, True))(0)
        ' Length 5 + 5 = 10 over 3 vertices; the ends lie 6 apart, and 10 / 6 rounds to 1.67.
        Assert.Equal({"10", "3", "6", "1.67", "3.8"}, {"LENGTH", "VERTICES", "STRAIGHT", "SINUOSITY", "FRACTAL"}.Select(Function(k) CDbl(row(k)).ToString()))
    End Sub

    <Fact>
    Public Sub FlipByPointStartsEachLineAtTheNamedEndAndLeavesThemForAnUnknownOne()
        Dim h As DatasetHandle = Lines("LINESTRING (0 0,10 10)|id=1", "LINESTRING (0 10,10 0)|id=2")
        ' With FlipStartNorth the first line is reversed so that it starts at its northern end (10
        ' 10); the second already starts at its northern end (0 10).
        Assert.Equal({"LINESTRING (10 10,0 0)", "LINESTRING (0 10,10 0)"}, Wkts(DistanceSelectors.FlipPolylinesBasedOnPoint(h, Out(), DistanceSelectors.FlipStartNorth)))
        ' With FlipStartEast both lines are reversed, to start at (10 10) and (10 0).
        Assert.Equal({"LINESTRING (10 10,0 0)", "LINESTRING (10 0,0 10)"}, Wkts(DistanceSelectors.FlipPolylinesBasedOnPoint(h, Out(), DistanceSelectors.FlipStartEast)))
        ' An unknown option leaves every line as it was.
        Assert.Equal({"LINESTRING (0 0,10 10)", "LINESTRING (0 10,10 0)"}, Wkts(DistanceSelectors.FlipPolylinesBasedOnPoint(h, Out(), "bogus")))
    End Sub
End Class
