Imports System.Globalization
Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.13.vb, called as their entry points call them behind the
''' licence gate: connect points, station points, select and flip, clean dangles and pseudo nodes,
''' buffer polylines, renode, export nodes.
''' </summary>
Public Class PolylineNodeJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Parses with the invariant culture and rounds to 6 decimals before formatting back. A stored
    ''' station such as "4.0000000001" or "4" therefore compares as "4", whatever precision the
    ''' field was written with.
    ''' </summary>
    Private Shared Function Num(ByVal s As String) As String
        Return Math.Round(Double.Parse(s, CultureInfo.InvariantCulture), 6).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Rebuilds the geometry from the WKT stored under the empty key and rounds its area to 2
    ''' decimals. This lets buffer areas built from arc segments be checked against a range or a
    ''' whole value such as 20.0.
    ''' </summary>
    Private Shared Function Area(ByVal row As Dictionary(Of String, String)) As Double
        Return Math.Round(Geometry.CreateFromWkt(row("")).Area(), 2)
    End Function

    ''' <summary>
    ''' Shorthand for a line layer; each item has the same "WKT|FIELD=value" form as the other
    ''' layers.
    ''' </summary>
    Private Function Lines(ByVal sName As String, ByVal ParamArray items() As String) As DatasetHandle
        Return Layer(sName, wkbGeometryType.wkbLineString, items)
    End Function

    <Fact>
    Public Sub ConnectPointsJoinsNearestNeighboursWithinTheCutOffOncePerPair()
        Dim h As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|N=a", "POINT (1 0)|N=b", "POINT (3 0)|N=c", "POINT (10 0)|N=d")
        ' The points lie at x = 0, 1, 3 and 10. The nearest point to a is b, and the nearest to b
        ' is a, so that pair gives one line. The nearest to c is b, at distance 2. The nearest to
        ' d is c, at distance 7, which is beyond the cut-off of 5, so d gets no line.
        Dim rows = Written(KeyValueSelectors.ConnectPoints(h, P("c1.shp"), 1, 5, False))
        Assert.Equal({"a 0-1", "c 2-1"}, rows.Select(Function(r) r("N") & " " & r("FROM_FID") & "-" & r("TO_FID")))
        Assert.Equal("LINESTRING (0 0,1 0)", rows(0)(""))
        ' Duplicates keep the line back; a cut-off of 0 sets no limit.
        rows = Written(KeyValueSelectors.ConnectPoints(h, P("c2.shp"), 1, 0, True))
        ' With no cut-off, d now links to c at distance 7. The a-b pair appears in both
        ' directions, as 0-1 and 1-0.
        Assert.Equal({"0-1", "1-0", "2-1", "3-2"}, rows.Select(Function(r) r("FROM_FID") & "-" & r("TO_FID")))
    End Sub

    <Fact>
    Public Sub StationPointsStepAlongEachLineAndRefuseADistanceOfZero()
        Dim h As DatasetHandle = Lines("l.shp", "LINESTRING (0 0,10 0)|N=a")
        ' Stepping 4 along the 10 long line gives stations 0, 4 and 8. The next step, 12, lies
        ' past the end. Each point copies the line's N value.
        Dim rows = Written(KeyValueSelectors.StationPoints(h, P("s.shp"), 4, StringDecoder.Decode(5281)))
        Assert.Equal({"POINT (0 0) 0 a", "POINT (4 0) 4 a", "POINT (8 0) 8 a"}, rows.Select(Function(r) r("") & " " & Num(r("STATION")) & " " & r("N")))
        ' A step of 0 returns Nothing, and the next assert shows that no output file is created
        ' either.
        Assert.Null(KeyValueSelectors.StationPoints(h, P("s0.shp"), 0, StringDecoder.Decode(5281)))
        Assert.False(File.Exists(P("s0.shp")))
    End Sub

    <Fact>
    Public Sub SelectAndFlipReversesTheLinesTheFilterSelectsAndRefusesABadExpression()
        Dim h As DatasetHandle = Lines("f.shp", "LINESTRING (0 0,1 0,2 1)|K=r", "LINESTRING (5 5,6 6)|K=k")
        ' Only the line that matches K = 'r' comes out reversed. The other line is still written,
        ' unchanged, and both lines keep their attributes.
        Dim rows = Written(DistanceSelectors.SelectAndFlip(h, P("f1.shp"), "K = 'r'", StringDecoder.Decode(65514), StringDecoder.Decode(2640)))
        Assert.Equal({"LINESTRING (2 1,1 0,0 0)", "LINESTRING (5 5,6 6)"}, rows.Select(Function(r) r("")))
        Assert.Equal("r", rows(0)("K"))
        ' A filter that names a field the layer lacks makes the call return Nothing.
        Assert.Null(DistanceSelectors.SelectAndFlip(h, P("f2.shp"), "NOFIELD = 1", StringDecoder.Decode(65514), StringDecoder.Decode(2640)))
        ' The failed filter does not stay on the input.
        Assert.Equal(2, Written(DistanceSelectors.SelectAndFlip(h, P("f3.shp"), "K = 'x'", "", "")).Count)
    End Sub

    <Fact>
    Public Sub CleanDanglesTrimsOvershootsAndExtendsUndershootsToTheLineOrItsNearestVertex()
        Dim h As DatasetHandle = Lines("d.shp", "LINESTRING (0 0,10 0)|N=a", "LINESTRING (5 -5,5 0.5)|N=b",
                                       "LINESTRING (0 5,7.5 5,10 5)|N=c", "LINESTRING (7 4.6,7 0)|N=d")
        Dim rows = Written(DistanceSelectors.CleanDangles(h, P("d1.shp"), 1, False, False, 0.001))
        ' At tolerance 1, b overshoots a by 0.5, so b's end is cut back to (5 0). d stops 0.4
        ' short of c, so d is extended up to (7 5). Each line that is met gets the meeting vertex
        ' inserted: a gets 5 0 and 7 0, and c gets 7 5.
        Assert.Equal({"a LINESTRING (0 0,5 0,7 0,10 0)", "b LINESTRING (5 -5,5 0)", "c LINESTRING (0 5,7 5,7.5 5.0,10 5)", "d LINESTRING (7 5,7.0 4.6,7 0)"},
                     rows.Select(Function(r) r("N") & " " & r("")))
        ' With the third argument True, d's end goes to c's nearest existing vertex, (7.5 5),
        ' instead of a new point on c. Because of that, c gains no new vertex.
        rows = Written(DistanceSelectors.CleanDangles(h, P("d2.shp"), 1, True, False, 0.001))
        Assert.Equal({"LINESTRING (0 5,7.5 5.0,10 5)", "LINESTRING (7.5 5.0,7.0 4.6,7 0)"}, rows.Skip(2).Select(Function(r) r("")))
        ' Below the tolerance nothing is a dangle.
        rows = Written(DistanceSelectors.CleanDangles(h, P("d3.shp"), 0.3, False, False, 0))
        ' b still gets a vertex at (5 0), where it crosses a. Its 0.5 overshoot stays, because 0.5
        ' is above 0.3.
        Assert.Equal("LINESTRING (5 -5,5 0,5.0 0.5)", rows(1)(""))
    End Sub

    <Fact>
    Public Sub CleanDanglesClosesAGapBetweenTwoLineEndsWithoutARepeatedVertex()
        Dim h As DatasetHandle = Lines("g.shp", "LINESTRING (0 0,10 0)", "LINESTRING (12 -10,12 -1)")
        ' The end of a at (10 0) lies about 2.24 from b's end at (12 -1), which is within 3. So a
        ' is extended straight to that end, and b is left as it was.
        Dim rows = Written(DistanceSelectors.CleanDangles(h, P("g1.shp"), 3, False, False, 0.001))
        Assert.Equal({"LINESTRING (0 0,10 0,12 -1)", "LINESTRING (12 -10,12 -1)"}, rows.Select(Function(r) r("")))
    End Sub

    <Fact>
    Public Sub CleanPseudoNodesMergesLinesWithEqualDissolveFieldsByTheWizardsRules()
        Dim h As DatasetHandle = Lines("ps.shp", "LINESTRING (0 0,1 0)|T=a|V=1", "LINESTRING (2 0,1 0)|T=a|V=2",
                                       "LINESTRING (2 0,3 0)|T=b|V=4", "LINESTRING (3 0,4 0)|T=b|V=8", "LINESTRING (3 0,3 1)|T=b|V=16")
        ' The entry parses the wizard's strings: "A;B;" and "field 7802 rule;".
        Dim oFields As List(Of String) = UpdateRuleParser.ParseFieldList(h, "T;", StringDecoder.Decode(5708))
        ' The rule string is built from separators the parser expects. The result below shows that
        ' the merged V is 3, made from the values 1 and 2.
        Dim oRules = UpdateRuleParser.ParseUpdateRules(h, "V" & StringDecoder.Decode(7802) & StringDecoder.Decode(52252) & ";", StringDecoder.Decode(5708))
        Dim rows = Written(DistanceSelectors.CleanPseudoNodes(h, P("ps1.shp"), oFields, oRules))
        ' (1 0) joins two lines with T = a, so they merge, and the second line is reversed to run
        ' on. (2 0) joins lines with different T, so it is kept. (3 0) has three lines meeting, so
        ' it is not a pseudo node.
        Assert.Equal({"LINESTRING (0 0,1 0,2 0) a 3", "LINESTRING (2 0,3 0) b 4", "LINESTRING (3 0,4 0) b 8", "LINESTRING (3 0,3 1) b 16"},
                     rows.Select(Function(r) r("") & " " & r("T") & " " & r("V")))
        ' Without dissolve fields every pseudo node goes; a field without a rule keeps the first line's value.
        rows = Written(DistanceSelectors.CleanPseudoNodes(h, P("ps2.shp"), New List(Of String), New Dictionary(Of String, String)))
        ' With no dissolve fields, the merge carries on through (2 0) and stops at (3 0), where
        ' three lines still meet.
        Assert.Equal("LINESTRING (0 0,1 0,2 0,3 0) a 1", rows(0)("") & " " & rows(0)("T") & " " & rows(0)("V"))
    End Sub

    <Fact>
    Public Sub BufferPolylinesTakesTheSideAndEndOptions()
        Dim h As DatasetHandle = Lines("b.shp", "LINESTRING (0 0,10 0)|N=a")
        ' A 1 wide buffer on both sides gives 10 x 2 = 20. The round ends add about pi, for a
        ' total near 23.14. The small range allows for the arcs being made of straight segments.
        Dim both As Double = Area(Written(DistanceSelectors.BufferPolylines(h, P("b1.shp"), StringDecoder.Decode(78763), False, 1, "", False, "", "", False))(0))
        Assert.InRange(both, 23.1, 23.15)
        ' Flat ends leave only the 10 x 2 rectangle, so the area is exactly 20.
        Dim flat = Written(DistanceSelectors.BufferPolylines(h, P("b2.shp"), StringDecoder.Decode(78763), True, 1, "", False, "", "", False))
        Assert.Equal(20.0, Area(flat(0)))
        Assert.Equal("a", flat(0)("N"))
        Dim e As New OSGeo.OGR.Envelope()
        For Each sSide As String In {StringDecoder.Decode(78739), StringDecoder.Decode(78713)}
            Dim side = Written(DistanceSelectors.BufferPolylines(h, P("b" & sSide & ".shp"), sSide, False, 1, "", False, "", "", False))
            Geometry.CreateFromWkt(side(0)("")).GetEnvelope(e)
            ' Each side option gives a 10 x 1 strip. Its rounded MaxY is 1 for the first option
            ' and 0 for the second, which shows which side of the line each option covers.
            Assert.Equal({10.0, If(sSide = StringDecoder.Decode(78739), 1.0, 0.0)}, {Area(side(0)), Math.Round(e.MaxY, 6)})
        Next
    End Sub

    <Fact>
    Public Sub BufferPolylinesDissolvesByFieldWithStatisticsAndTheDistanceField()
        Dim h As DatasetHandle = Lines("bd.shp", "LINESTRING (0 0,10 0)|K=x|D=1|V=2", "LINESTRING (0 20,10 20)|K=x|D=1|V=4",
                                       "LINESTRING (0 40,10 40)|K=y|D=0|V=8")
        Dim s7802 As String = StringDecoder.Decode(7802), s5274 As String = StringDecoder.Decode(5274)
        Dim sStats As String = "V" & s7802 & StringDecoder.Decode(52241) & s5274 & "D" & s7802 & StringDecoder.Decode(52234) & s5274
        ' The area of 40 is 2 x (10 x 2). This shows that each line is buffered by its D value of
        ' 1, not by the fixed 5. MEAN_V is 3, from V values 2 and 4.
        Dim rows = Written(DistanceSelectors.BufferPolylines(h, P("bd1.shp"), "", True, 5, "D", True, "K" & s5274, sStats, True))
        ' D=0 buffers nothing, so only group x remains: one multipart feature of both buffers.
        Assert.Equal({"x 3 2"}, rows.Select(Function(r) r("K") & " " & Num(r("MEAN_V")) & " " & r("COUNT_D")))
        Assert.StartsWith("MULTIPOLYGON", rows(0)(""))
        Assert.Equal(40.0, Area(rows(0)))
        ' With the last argument False, the two buffers of group x are written as separate
        ' features instead of one multipart feature.
        Assert.Equal(2, Written(DistanceSelectors.BufferPolylines(h, P("bd2.shp"), "", True, 5, "D", True, "K" & s5274, sStats, False)).Count)
    End Sub

    <Fact>
    Public Sub RenodePolylinesCutsAtCrossingsAndWritesNodesAndLinks()
        Dim h As DatasetHandle = Lines("r.shp", "LINESTRING (0 0,2 2)|N=a", "LINESTRING (0 2,2 0)|N=b", "LINESTRING (5 5,6 5)|N=c")
        ' Nodes are numbered from 1 in the order they are met: a's start, the crossing at (1 1),
        ' a's end, then b's ends, then c's ends. The crossing is reused as node 2 for b.
        Dim nodes = Written(DistanceSelectors.RenodePolylines(h, P("rn.shp"), P("rl.shp")))
        Assert.Equal({"1 POINT (0 0)", "2 POINT (1 1)", "3 POINT (2 2)", "4 POINT (0 2)", "5 POINT (2 0)", "6 POINT (5 5)", "7 POINT (6 5)"},
                     nodes.Select(Function(r) r("NODE_ID") & " " & r("")))
        Assert.Equal({"a 1-2", "a 2-3", "b 4-2", "b 2-5", "c 6-7"}, ReadLayer(P("rl.shp")).Select(Function(r) r("N") & " " & r("FNODE") & "-" & r("TNODE")))
    End Sub

    <Fact>
    Public Sub ExportNodesWritesTheKindsAskedForWithTheLinksMeetingThere()
        Dim h As DatasetHandle = Lines("n.shp", "LINESTRING (0 0,1 0)|ID=11", "LINESTRING (1 0,2 0)|ID=12", "LINESTRING (1 0,1 1)|ID=13", "LINESTRING (2 0,3 0)|ID=14")
        ' (2 0) has valency 2, so with these flags it is not written. It still takes NODE_ID 3,
        ' which shows that IDs are given before the kinds are filtered. The ID column lists the
        ' IDs of the lines meeting at each node.
        Dim rows = Written(DistanceSelectors.ExportNodes(h, P("n1.shp"), True, False, True, "ID"))
        Assert.Equal({"1 Dangling 1 11 POINT (0 0)", "2 Regular 3 11,12,13 POINT (1 0)", "4 Dangling 1 13 POINT (1 1)", "5 Dangling 1 14 POINT (3 0)"},
                     rows.Select(Function(r) r("NODE_ID") & " " & r("NODE_TYPE") & " " & r("VALENCY") & " " & r("ID") & " " & r("")))
        ' Only the valency-2 node at (2 0) is written. An empty field name leaves the ID column
        ' out.
        rows = Written(DistanceSelectors.ExportNodes(h, P("n2.shp"), False, True, False, ""))
        Assert.Equal({"POINT (2 0)"}, rows.Select(Function(r) r("")))
        Assert.False(rows(0).ContainsKey("ID"))
    End Sub

End Class
