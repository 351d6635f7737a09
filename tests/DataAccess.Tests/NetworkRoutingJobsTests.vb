Imports System.IO
Imports DataAccess
Imports GalneVio
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.21.vb, called as their entry points call them behind the
''' licence gate, on networks written to and read back from GalneVio's network file: shortest
''' path, travelling salesman, OD matrix, closest facility, allocation on a network.
''' </summary>
Public Class NetworkRoutingJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' Four 10-long links around the square from (0 0) to (10 10), digitized anticlockwise, so the
    ''' top link runs from (10 10) to (0 10) and every point on the ring has two ways round.
    ''' </summary>
    Private Shared Function Ring() As String()
        Return {"0 0,10 0", "10 0,10 10", "10 10,0 10", "0 10,0 0"}
    End Function

    <Fact>
    Public Sub ShortestPathRoutesLegByLegInSortOrderSkippingPointsOffTheNetwork()
        ' At tolerance 1.5, (5 -1) and (11 7) land on (5 0) and (10 7), and (0 5) is already on
        ' the left link. (50 50) is too far to snap, so its ord 0 drops out of the sequence.
        Dim pts As DatasetHandle = Points("pts.shp", "POINT (5 -1)|ord=3", "POINT (11 7)|ord=1", "POINT (50 50)|ord=0", "POINT (0 5)|ord=2")
        Dim rs = Written(OdMatrixSelectors.generateShortestPath(Net(Ring()), P("sp.shp"), pts, 1.5, Nothing, "", "ord", "Asc"))
        ' Ascending ord visits FID 1, 3, 0. Leg 1 from (10 7) to (0 5) costs 3 + 10 + 5 = 18 over
        ' the top, against 22 over the bottom. Leg 2 from (0 5) to (5 0) costs 5 + 5 = 10, and
        ' COST equals LENGTH here.
        Assert.Equal({"1 1 3 18 18", "2 3 0 10 10"}, Rows(rs, "SEQ", "FROM_ID", "TO_ID", "COST", "LENGTH"))
        ' Each leg's geometry starts and ends at the snapped points, not at the input points.
        Assert.Equal({"LINESTRING (10 7,10 10,0 10,0 5)", "LINESTRING (0 5,0 0,5 0)"}, Rows(rs, ""))
        ' Descending ord reverses the visits to FID 0, 3, 1; the sort words are read in either
        ' case, "Asc" and "DESC".
        rs = Written(OdMatrixSelectors.generateShortestPath(Net(Ring()), P("desc.shp"), pts, 1.5, Nothing, "", "ord", "DESC"))
        Assert.Equal({"0 3", "3 1"}, Rows(rs, "FROM_ID", "TO_ID"))
    End Sub

    <Fact>
    Public Sub BarriersBlockTheDirectionTheirFieldGivesOrBothWays()
        ' From (10 7) to (0 5), the short way of 18 crosses the top link, and the long way round
        ' the bottom is 22.
        Dim pts As DatasetHandle = Points("pts.shp", "POINT (10 7)", "POINT (0 5)")
        ' The top link is digitized from (10 10) to (0 10), the way the route wants to go over it.
        For Each c In {New With {.Dir = "<TF>", .Field = "dir", .Cost = "18"}, New With {.Dir = "<FT>", .Field = "dir", .Cost = "22"},
                       New With {.Dir = "<TF>", .Field = StringDecoder.Decode(59400), .Cost = "22"}}
            ' Random names keep each case's barrier and output files apart in the one folder;
            ' tolerance 1 reaches the barrier at (5 10.5), half a unit above the top link.
            Dim barriers As DatasetHandle = Points(Path.GetRandomFileName() & ".shp", "POINT (5 10.5)|dir=" & c.Dir)
            Dim rs = Written(OdMatrixSelectors.generateShortestPath(Net(Ring()), P(Path.GetRandomFileName() & ".shp"), pts, 1, barriers, c.Field, "", "ASC"))
            ' A <TF> barrier leaves the digitized direction open, so the cost is 18. <FT> closes
            ' that direction and forces 22. The third case names another field and also gives 22,
            ' as a barrier closed both ways would.
            Assert.Equal({c.Cost}, Rows(rs, "COST"))
        Next
    End Sub

    <Fact>
    Public Sub TravelingSalesmanImprovesTheNearestFirstOrder()
        Dim origin As DatasetHandle = Points("o.shp", "POINT (0 1)")
        Dim sites As DatasetHandle = Points("s.shp", "POINT (2 0.5)", "POINT (-3 0)", "POINT (10 0)", "POINT (5 30)")
        ' Tolerance 2 snaps the origin (0 1) to (0 0) and (2 0.5) to (2 0), and leaves (5 30) out.
        ' The open.shp run passes False twice and the round.shp run passes True twice.
        Dim rs = Written(OdMatrixSelectors.generateTravelingSalesman(Net("-10 0,0 0", "0 0,20 0"), origin, sites, P("open.shp"), 2, Nothing, "", False, False))
        ' Nearest first gives 2, -3, 10 (20 long); reversing a stretch gives -3, 2, 10 (16).
        Assert.Equal({"1 0 1 3", "2 1 0 5", "3 0 2 8"}, Rows(rs, "SEQ", "FROM_ID", "TO_ID", "DISTANCE"))
        ' The rows read: origin 0 to site 1 (-3) costs 3, site 1 to site 0 (2) costs 5, and site 0
        ' to site 2 (10) costs 8; the first leg's geometry starts at the snapped origin.
        Assert.Equal("LINESTRING (0 0,-3 0)", rs(0)(""))
        rs = Written(OdMatrixSelectors.generateTravelingSalesman(Net("-10 0,0 0", "0 0,20 0"), origin, sites, P("round.shp"), 2, Nothing, "", True, True))
        ' Closing the tour adds the 10 back from (10 0) to (0 0), so the four distances sum to 16
        ' + 10 = 26.
        Assert.Equal(26, rs.Sum(Function(r) Val(r("DISTANCE"))))
        ' FROM_ID 0 in the first row and TO_ID 0 in the fourth are the origin, which both starts
        ' and ends the round trip.
        Assert.Equal({"0", "0"}, {rs(0)("FROM_ID"), rs(3)("TO_ID")})
        ' This last row's geometry ends at the origin's own point (0 1), not at its snapped
        ' position.
        Assert.Equal("LINESTRING (10 0,0 1)", rs(3)(""))
    End Sub

    <Fact>
    Public Sub ODMatrixWritesThePairsWithinTheCutOff()
        Dim origins As DatasetHandle = Points("o.shp", "POINT (0 0)", "POINT (20 0)")
        Dim dests As DatasetHandle = Points("d.shp", "POINT (5 0)", "POINT (18 1)")
        ' Tolerance 1 snaps (18 1) to (18 0). Cut-off 16 keeps origin 0 to destination 0 (5),
        ' origin 1 to destination 0 (15) and origin 1 to destination 1 (2), and drops origin 0 to
        ' destination 1 (18).
        Dim rs = Written(OdMatrixSelectors.generateODMatrix(Net("0 0,10 0", "10 0,20 0"), origins, dests, P("od.shp"), 1, Nothing, "", False, 16))
        Assert.Equal({"0 0 5", "1 0 15", "1 1 2"}, Rows(rs, "ORIG_ID", "DEST_ID", "DISTANCE"))
        ' The 15-long path shows (18 0) as a vertex, where destination 1 was snapped onto the
        ' link.
        Assert.Equal({"LINESTRING (0 0,5 0)", "LINESTRING (20 0,18 0,10 0,5 0)", "LINESTRING (20 0,18 0)"}, Rows(rs, ""))
        ' With the True flag, straight lines are written between the input points instead, so the
        ' third pair joins (20 0) to (18 1).
        rs = Written(OdMatrixSelectors.generateODMatrix(Net("0 0,10 0", "10 0,20 0"), origins, dests, P("straight.shp"), 1, Nothing, "", True, 16))
        Assert.Equal("LINESTRING (20 0,18 1)", rs(2)(""))
        ' The shortest pair is 2 long, so a cut-off of 1 leaves no row and the worker returns
        ' Nothing.
        Assert.Null(OdMatrixSelectors.generateODMatrix(Net("0 0,10 0", "10 0,20 0"), origins, dests, P("none.shp"), 1, Nothing, "", False, 1))
    End Sub

    <Fact>
    Public Sub ClosestFacilitiesRankByTheTripInTheChosenDirection()
        Dim customers As DatasetHandle = Points("c.shp", "POINT (0 0)")
        ' (-6 0) is FID 0 and (4 0) is FID 1.
        Dim sites As DatasetHandle = Points("f.shp", "POINT (-6 0)", "POINT (4 0)")
        ' West of the customer the road is one way towards it.
        Dim rs = Written(OdMatrixSelectors.generateLocationAllocation(Net(">-10 0,0 0", "0 0,10 0"), customers, sites, P("to.shp"), 1, 2, True, Nothing, "", False, 1000000000.0))
        ' With the True flag, the trips run from each facility to the customer: 4 from the east
        ' and 6 from the west along the one-way link, ranked 1 and 2.
        Assert.Equal({"0 1 1 4", "0 0 2 6"}, Rows(rs, "ORIG_ID", "DEST_ID", "RANK", "DISTANCE"))
        Assert.Equal("LINESTRING (-6 0,0 0)", rs(1)(""))
        ' Travelling from the customer, the one-way link cannot be used westward, so only the
        ' facility at (4 0) is reached.
        rs = Written(OdMatrixSelectors.generateLocationAllocation(Net(">-10 0,0 0", "0 0,10 0"), customers, sites, P("from.shp"), 1, 2, False, Nothing, "", False, 1000000000.0))
        Assert.Equal({"0 1 1 4"}, Rows(rs, "ORIG_ID", "DEST_ID", "RANK", "DISTANCE"))
        ' A cut-off of 5 drops the 6-long trip and keeps only FID 1.
        rs = Written(OdMatrixSelectors.generateLocationAllocation(Net(">-10 0,0 0", "0 0,10 0"), customers, sites, P("cut.shp"), 1, 2, True, Nothing, "", False, 5))
        Assert.Equal({"1"}, Rows(rs, "DEST_ID"))
    End Sub

    <Fact>
    Public Sub AllocationChoosesTheFacilitiesAndLinksEachCustomerToTheNearest()
        Dim facilities As DatasetHandle = Points("f.shp", "POINT (0 0)|name=F0|kind=a", "POINT (15 0)|name=F1|kind=b", "POINT (30 0)|name=F2|kind=c")
        Dim customers As DatasetHandle = Points("c.shp", "POINT (2 0)|cname=c0", "POINT (5 0)|cname=c1", "POINT (12 0)|cname=c2", "POINT (28 0)|cname=c3")
        ' All points lie on the one link from (0 0) to (30 0).
        Dim rs = Written(VertexSelectors.generateNetworkAllocationLinks(Net("0 0,30 0"), facilities, customers, P("links.shp"), P("fac.shp"), 2, 1,
                                                                    Nothing, StringDecoder.Decode(59400), "name", "kind", "cname", 1000000000.0))
        ' F0 and F1 are the facilities used. c3 at 28 goes to F1, 13 away, and F2 at 30 gets no
        ' customer.
        Assert.Equal({"c0 F0 a 2", "c1 F0 a 5", "c2 F1 b 3", "c3 F1 b 13"}, rs.Select(Function(r) r("CUST_NAME") & " " & r("FAC_NAME") & " " & r("FAC_TYPE") & " " & Val(r("DISTANCE"))))
        ' A link's geometry runs from the customer to its facility.
        Assert.Equal("LINESTRING (28 0,15 0)", rs(3)(""))
        Dim fac = ReadLayer(P("fac.shp"))
        ' The facility layer has a row per used facility, with its customer count and summed
        ' distance: F1 has 3 + 13 = 16 and F0 has 2 + 5 = 7.
        Assert.Equal({"POINT (15 0) F1 2 16", "POINT (0 0) F0 2 7"}, fac.Select(Function(r) r("") & " " & r("FAC_NAME") & " " & r("N_CUST") & " " & Val(r("DISTANCE"))))
    End Sub

End Class
