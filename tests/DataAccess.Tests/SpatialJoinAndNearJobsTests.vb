Imports System.Globalization
Imports System.IO
Imports DataAccess
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.5.vb, called as their entry points call them behind the
''' licence gate: spatial join, feature distances, near, allocate, spider diagrams, duplicates.
''' </summary>
Public Class SpatialJoinAndNearJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Parses with the invariant culture and rounds to six places, so tiny floating-point
    ''' differences in computed lengths and distances do not break equality.
    ''' </summary>
    Private Shared Function Num(ByVal s As String) As Double
        Return Math.Round(Double.Parse(s, CultureInfo.InvariantCulture), 6)
    End Function

    ''' <summary>The wizard's summary list: field, 7802, rule, 5274 for each grid row.</summary>
    Private Shared Function Rules(ByVal ParamArray pairs() As String) As String
        Dim s As String = ""
        ' Each pair adds field, separator, rule and terminator; pairs must come in twos or pairs(i
        ' + 1) runs past the array.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            s &= pairs(i) & StringDecoder.Decode(7802) & pairs(i + 1) & StringDecoder.Decode(5274)
        Next
        Return s
    End Function

    <Fact>
    Public Sub SpatialJoinOneToOneTakesTheNearestJoinFeatureAndKeepAllKeepsTheRest()
        ' The targets are at x = 0, 5 and 50, and the join points at x = 1 and 4.5.
        Dim pTarget As DatasetHandle = Layer("t.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|ID=1", "POINT (5 0)|ID=2", "POINT (50 0)|ID=3")
        Dim pJoin As DatasetHandle = Layer("j.shp", wkbGeometryType.wkbPoint, "POINT (1 0)|NAME=a", "POINT (4.5 0)|NAME=b")
        ' MISSING names a field that is absent from the join layer, and the join must still
        ' succeed.
        Dim sRules As String = Rules("NAME", StringDecoder.Decode(52234), "MISSING", StringDecoder.Decode(52234))
        ' With a cutoff of 2, target 1 is 1 from a and target 2 is 0.5 from b. Target 3 is 45.5
        ' from b and is dropped while keep-all is False.
        Dim rows = Written(AttributeTransferTool.ABSpatialJoin(pTarget, pJoin, P("o1.shp"), 2, sRules, False, "", "", ""))
        Assert.Equal({"1 a", "2 b"}, rows.Select(Function(r) r("ID") & " " & r("NAME")))
        ' With keep-all True, target 3 is also written, with an empty NAME and its own geometry.
        rows = Written(AttributeTransferTool.ABSpatialJoin(pTarget, pJoin, P("o2.shp"), 2, sRules, True, "", "", ""))
        Assert.Equal({"a", "b", ""}, rows.Select(Function(r) r("NAME")))
        Assert.Equal("POINT (50 0)", rows(2)(""))
    End Sub

    <Fact>
    Public Sub SpatialJoinStatisticsSummariseEveryJoinFeatureInReach()
        Dim pTarget As DatasetHandle = Layer("sq.shp", wkbGeometryType.wkbPolygon,
                                             "POLYGON ((0 0,10 0,10 10,0 10,0 0))|ID=1", "POLYGON ((20 0,30 0,30 10,20 10,20 0))|ID=2")
        ' Line x runs from inside square 1 out to x = 15, line y lies wholly inside square 1, and
        ' line z is far from both squares.
        Dim pJoin As DatasetHandle = Layer("ln.shp", wkbGeometryType.wkbLineString,
                                           "LINESTRING (5 5,15 5)|V=2.0|NAME=x", "LINESTRING (4 4,4 6)|V=4.0|NAME=y", "LINESTRING (50 5,60 5)|V=8.0|NAME=z")
        Dim sRules As String = Rules("V", StringDecoder.Decode(52241), "NAME", StringDecoder.Decode(52234))
        ' With a cutoff of 0, square 1 touches x and y. This gives V = 3 from the values 2 and 4,
        ' IN_LENGTH = 5 + 2 = 7 for the parts inside the square, and a count of 2.
        Dim rows = Written(AttributeTransferTool.ABSpatialJoinDataStatistics(pTarget, pJoin, P("st.shp"), 0, sRules, True, "", ""))
        Assert.Equal(2, rows.Count)
        Assert.Equal({3.0, 7.0}, {Num(rows(0)("V")), Num(rows(0)("IN_LENGTH"))})
        Assert.Equal({"2", "2"}, {rows(0)("NAME"), rows(0)("JOIN_COUNT")})
        ' The first line ends 5 short of the second square; a cutoff of 5 reaches it.
        Assert.Equal({"", "0", "0"}, {rows(1)("V"), rows(1)("NAME"), rows(1)("JOIN_COUNT")})
        ' These rules give V = 6 (2 + 4) for square 1 and V = 2 for square 2, whose only reach is
        ' line x, and NAME x for both. With keep-all False, JOIN_COUNT is left out.
        sRules = Rules("V", StringDecoder.Decode(52252), "NAME", StringDecoder.Decode(52268))
        rows = Written(AttributeTransferTool.ABSpatialJoinDataStatistics(pTarget, pJoin, P("st2.shp"), 5, sRules, False, "", ""))
        Assert.Equal({6.0, 2.0}, {Num(rows(0)("V")), Num(rows(1)("V"))})
        Assert.Equal({"x", "x"}, {rows(0)("NAME"), rows(1)("NAME")})
        Assert.False(rows(0).ContainsKey("JOIN_COUNT"))
    End Sub

    <Fact>
    Public Sub ClosestFeatureDistanceMeasuresBetweenShapesAndWritesCentroids()
        ' Squares 1 and 2 are 1 apart, and square 3 is 18 from square 2.
        Dim pIn As DatasetHandle = Layer("p.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,2 0,2 2,0 2,0 0))|ID=1",
                                         "POLYGON ((3 0,5 0,5 2,3 2,3 0))|ID=2", "POLYGON ((20 0,22 0,22 2,20 2,20 0))|ID=3")
        ' With a cutoff of 1.5, squares 1 and 2 find each other at distance 1 with a zero-based
        ' NEAR_FID, and square 3 gets -1 for both. The written geometries are centroids, and the
        ' input attributes are carried over.
        Dim rows = Written(AttributeTransferTool.ABClosestFeatureDistance(pIn, P("cd.shp"), 1.5, "", ""))
        Assert.Equal({"POINT (1 1)", "POINT (4 1)", "POINT (21 1)"}, rows.Select(Function(r) r("")))
        Assert.Equal({"1", "0", "-1"}, rows.Select(Function(r) r("NEAR_FID")))
        Assert.Equal({1.0, 1.0, -1.0}, rows.Select(Function(r) Num(r("NEAR_DIST"))))
        Assert.Equal("3", rows(2)("ID"))
    End Sub

    <Fact>
    Public Sub NearFeatureWorksInTheSpatialReferenceChosen()
        Dim pIn As DatasetHandle = Layer("in.shp", wkbGeometryType.wkbPoint, 3857, "POINT (0 0)|ID=1", "POINT (0 5000)|ID=2")
        Dim pNear As DatasetHandle = Layer("near.shp", wkbGeometryType.wkbPoint, 4326, "POINT (0.001 0)|ID=7")
        ' With True, the near point is taken into the input's metre-based system, where 0.001
        ' degrees of longitude at the equator is about 111.32 m. Point 2 is 5000 m away, past the
        ' 200 cutoff, so it gets -1, and the geometry stays in the input system.
        Dim rows = Written(AttributeTransferTool.ABNear(pIn, pNear, P("n1.shp"), 200, "", "", True))
        Assert.Equal({111.319491, -1.0}, rows.Select(Function(r) Num(r("NEAR_DIST"))))
        Assert.Equal({"0", "-1"}, rows.Select(Function(r) r("NEAR_FID")))
        Assert.Equal("POINT (0 0)", rows(0)(""))
        ' With False, the work is done in the near layer's degrees, so the distance is 0.001 and
        ' the 5000 m point is written at about 0.04491 degrees latitude. The pattern accepts 0 or
        ' 0.0 for x.
        rows = Written(AttributeTransferTool.ABNear(pIn, pNear, P("n2.shp"), 200, "", "", False))
        Assert.Equal(0.001, Num(rows(0)("NEAR_DIST")))
        Assert.Matches("^POINT \(0(\.0)? 0\.04491", rows(1)(""))
    End Sub

    <Fact>
    Public Sub AllocateChoosesTheFacilitiesThatServeMostCustomersNearest()
        Dim pFac As DatasetHandle = Layer("fac.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|NAME=f0", "POINT (10 0)|NAME=f1", "POINT (100 0)|NAME=f2")
        Dim pCust As DatasetHandle = Layer("cust.shp", wkbGeometryType.wkbPoint, "POINT (1 0)|CN=c0", "POINT (-1 0)|CN=c1", "POINT (99 0)|CN=c2", "POINT (500 0)|CN=c3")
        Dim sFacOut As String = P("chosen.shp")
        ' Two of the three facilities are chosen, with a cutoff of 50. f0 serves c0 and c1 at 1
        ' each and f2 serves c2 at 1, while c3 is 400 from f2 and gets no link. Links run from
        ' facility to customer, and the empty type field leaves FAC_TYPE out.
        Dim rows = Written(AttributeTransferTool.ABAllocate(pFac, pCust, P("links.shp"), sFacOut, 2, "NAME", "", "CN", 50, True))
        Assert.Equal({"c0 f0", "c1 f0", "c2 f2"}, rows.Select(Function(r) r("CUST_NAME") & " " & r("FAC_NAME")))
        Assert.Equal("LINESTRING (0 0,1 0)", rows(0)(""))
        Assert.False(rows(0).ContainsKey("FAC_TYPE"))
        Dim chosen = ReadLayer(sFacOut)
        ' Each chosen facility carries its customer count and summed distance, which is 1 + 1 = 2
        ' for f0.
        Assert.Equal({"f0 2 2", "f2 1 1"}, chosen.Select(Function(r) r("NAME") & " " & r("CUSTOMERS") & " " & Num(r("TOTAL_DIST"))))
    End Sub

    <Fact>
    Public Sub SpiderDiagramAttributeLinkJoinsCentresToDestinationsOfTheirValue()
        Dim pCenters As DatasetHandle = Layer("c.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|K=a", "POINT (10 0)|K=b")
        Dim pDest As DatasetHandle = Layer("d.shp", wkbGeometryType.wkbPoint, "POINT (9 0)|DK=a", "POINT (0 1)|DK=a", "POINT (0 99)|DK=a", "POINT (1 0)|DK=b")
        ' With a cutoff of 20, (9 0) links to centre a although it lies 1 from b, because pairs
        ' form only on equal K and DK values. The point (0 99) is 99 away and is dropped.
        Dim rows = Written(AttributeTransferTool.ABSpiderDiagramAttributeLink(pCenters, pDest, P("sa.shp"), "K", "DK", 20, "", "", True))
        Assert.Equal({"LINESTRING (0 0,9 0)", "LINESTRING (0 0,0 1)", "LINESTRING (10 0,1 0)"}, rows.Select(Function(r) r("")))
        Assert.Equal({"0", "0", "1"}, rows.Select(Function(r) r("CENTER_FID")))
        ' An unknown destination field returns Nothing.
        Assert.Null(AttributeTransferTool.ABSpiderDiagramAttributeLink(pCenters, pDest, P("sb.shp"), "K", "NOFIELD", 20, "", "", True))
    End Sub

    <Fact>
    Public Sub SpiderDiagramLinksEachDestinationToItsNearestCentre()
        Dim pCenters As DatasetHandle = Layer("c.shp", wkbGeometryType.wkbPoint, "POINT (0 0)|K=a", "POINT (10 0)|K=b")
        Dim pDest As DatasetHandle = Layer("d.shp", wkbGeometryType.wkbPolygon, "POLYGON ((6 0,8 0,8 2,6 2,6 0))|DK=p", "POLYGON ((60 0,62 0,62 2,60 2,60 0))|DK=q")
        ' Square p's centroid (7 1) is about 3.16 from centre (10 0) and 7.07 from (0 0), so only
        ' the first is within 5. Square q is beyond 5 from both centres and gets no link.
        Dim rows = Written(AttributeTransferTool.ABSpiderDiagram(pCenters, pDest, P("sd.shp"), 5, "", "", True))
        Assert.Single(rows)
        Assert.Equal({"LINESTRING (10 0,7 1)", "p", "1"}, {rows(0)(""), rows(0)("DK"), rows(0)("CENTER_FID")})
    End Sub

    <Fact>
    Public Sub RemoveDuplicatesKeepsTheFirstOrDropsWhatTheReferenceHolds()
        ' Features 1 and 2 are the same triangle started at different vertices, and feature 3 is a
        ' separate triangle.
        Dim pSource As DatasetHandle = Layer("src.shp", wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 0))|ID=1",
                                             "POLYGON ((1 0,1 1,0 0,1 0))|ID=2", "POLYGON ((5 5,6 5,6 6,5 5))|ID=3")
        ' Without a reference, the first feature of each duplicate set is kept.
        Dim rows = Written(DuplicateRemovalTool.ABRemoveDuplicatesPolygonFeatures(pSource, P("u1.shp"), "", Nothing))
        Assert.Equal({"1", "3"}, rows.Select(Function(r) r("ID")))
        Dim pRef As DatasetHandle = Layer("ref.shp", wkbGeometryType.wkbPolygon, "POLYGON ((6 6,5 5,6 5,6 6))|ID=9")
        ' With a reference, a source feature equal to a reference feature is dropped, here 3
        ' rotated, while duplicates within the source are all kept.
        rows = Written(DuplicateRemovalTool.ABRemoveDuplicatesPolygonFeatures(pSource, P("u2.shp"), "", pRef))
        Assert.Equal({"1", "2"}, rows.Select(Function(r) r("ID")))
        Dim pPoints As DatasetHandle = Layer("pt.shp", wkbGeometryType.wkbPoint, "POINT (1 1)|ID=1", "POINT (1 1)|ID=2", "POINT (1 1.5)|ID=3")
        ' Points 1 and 2 coincide exactly, so with tolerance 0 point 2 is dropped, and point 3,
        ' 0.5 away, stays.
        rows = Written(KeyValueSelectors.ABRemoveDuplicatesLinearFeatures(pPoints, P("u3.shp"), 0, "", Nothing))
        Assert.Equal({"1", "3"}, rows.Select(Function(r) r("ID")))
    End Sub

End Class
