Imports System.IO
Imports DataAccess
Imports GalneVio
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.22.vb, called as their entry points call them behind the
''' licence gate, on networks written to and read back from GalneVio's network file: partition
''' network, unreachable links, and on stream networks sinks, sources, loops, traverse, classify.
''' </summary>
Public Class StreamNetworkJobsTests
    Inherits FolderTests

    ''' <summary>
    ''' A random file name lets several point layers sit in one test folder without clashing.
    ''' </summary>
    Private Function PointLayer(ByVal ParamArray items() As String) As DatasetHandle
        Return Layer(Path.GetRandomFileName() & ".shp", wkbGeometryType.wkbPoint, items)
    End Function

    ''' <summary>Streams flowing down into (5 0): two sources join at (5 5), one more joins at the mouth.</summary>
    Private Function Streams() As Network
        ' The links are numbered 0 to 3 in this order. Links 0 and 1 meet at (5 5), link 2 runs
        ' down to (5 0), and link 3 also ends at (5 0).
        Return Net(NetworkType.SDN, "0 10,5 5", "10 10,5 5", "5 5,5 0", "10 0,5 0")
    End Function

    <Fact>
    Public Sub PartitionSharesTheLinksOutUnlessOverlapsAreAllowed()
        Dim road As String() = {"0 0,10 0", "10 0,20 0", "20 0,30 0"}
        Dim pts As DatasetHandle = PointLayer("POINT (0 0)|cut=5", "POINT (30 1)|cut=12")
        ' Tolerance 2 snaps (30 1) onto (30 0). With the cut field, point 0 spends 5 along link 0,
        ' and point 1 spends 10 on link 2 and 2 more on link 1, ending at (18 0); the huge fixed
        ' cost is not used.
        Dim rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), P("field.shp"), pts, 2, 1000000000.0, "cut", Nothing, "", False, False))
        Assert.Equal({"0 0 5 LINESTRING (0 0,5 0)", "1 1 2 LINESTRING (20 0,18 0)", "1 2 10 LINESTRING (30 0,20 0)"}, Rows(rs, "POINT_ID", "LINK_ID", "COST", ""))
        ' With 25 each, the middle link is cut where both points arrive with the same cost to spare.
        rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), P("part.shp"), pts, 2, 25, "", Nothing, "", False, False))
        ' Point 0 takes link 0 (10) and 5 of link 1, and point 1 takes link 2 and the other 5.
        Assert.Equal({"0 10", "0 5", "1 5", "1 10"}, Rows(rs, "POINT_ID", "COST"))
        ' With overlap allowed, each point spends its full 25: its own end link, all of link 1 and
        ' 5 of the far end link.
        rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), P("over.shp"), pts, 2, 25, "", Nothing, "", True, False))
        Assert.Equal({"0 10", "0 10", "0 5", "1 5", "1 10", "1 10"}, Rows(rs, "POINT_ID", "COST"))
        ' The point (15 9) is 9 from the road, beyond tolerance 2, so no point snaps and the
        ' result is Nothing.
        Assert.Null(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), P("none.shp"), PointLayer("POINT (15 9)"), 2, 25, "", Nothing, "", False, False))
    End Sub

    <Fact>
    Public Sub UnreachableLinksAreThoseNoPointReachesPastTheBarriers()
        Dim road As String() = {"0 0,10 0", "10 0,20 0", "20 0,30 0", "50 0,60 0"}
        Dim pts As DatasetHandle = PointLayer("POINT (5 1)")
        ' Link 3 is not joined to the others, so it is the only unreachable link.
        Dim rs = Written(OdMatrixSelectors.vdnIdentifyUnreachableLinks(Net(NetworkType.Road, road), P("u.shp"), pts, 2, Nothing, ""))
        Assert.Equal({"3 LINESTRING (50 0,60 0)"}, Rows(rs, "LINK_ID", ""))
        ' The barrier snapped onto link 1 stops the search there, so link 2 also becomes
        ' unreachable.
        rs = Written(OdMatrixSelectors.vdnIdentifyUnreachableLinks(Net(NetworkType.Road, road), P("b.shp"), pts, 2, PointLayer("POINT (15 1)"), ""))
        Assert.Equal({"2", "3"}, Rows(rs, "LINK_ID"))
    End Sub

    <Fact>
    Public Sub SinksAndSourcesAreTheNodesWithNoOutflowOrNoInflow()
        ' The node at (5 0) has only inflow, and its node id is 3.
        Assert.Equal({"3 POINT (5 0)"}, Rows(Written(DataSelectors.vdnSDNFindSinks(Streams(), P("sinks.shp"))), "NODE_ID", ""))
        Assert.Equal({"POINT (0 10)", "POINT (10 10)", "POINT (10 0)"}, Rows(Written(DataSelectors.vdnSDNFindSources(Streams(), P("src.shp"))), ""))
    End Sub

    <Fact>
    Public Sub LoopsAreWrittenLinkByLinkAndNoneInATree()
        ' Links 0, 1 and 2 close a triangle, and link 3 hangs off it outside the loop.
        Dim rs = Written(DataSelectors.vdnSDNCheckForLoops(Net(NetworkType.SDN, "0 0,10 0", "10 0,5 5", "5 5,0 0", "0 0,0 -5"), P("loop.shp")))
        Assert.Equal({"1 0", "1 1", "1 2"}, Rows(rs, "LOOP_ID", "LINK_ID"))
        Assert.Empty(Written(DataSelectors.vdnSDNCheckForLoops(Streams(), P("tree.shp"))))
    End Sub

    <Fact>
    Public Sub TraverseGoesUpOrDownFromThePointInsideALinkAndStopsAtBarriers()
        Dim pts As DatasetHandle = PointLayer("POINT (6 2)")
        ' The point (6 2) snaps to (5 2) on link 2. Upstream gives the part of link 2 above that
        ' point, then links 0 and 1.
        Dim rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), P("up.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.UpStream, Nothing, ""))
        Assert.Equal({"0 2 LINESTRING (5 5,5 2)", "0 0 LINESTRING (0 10,5 5)", "0 1 LINESTRING (10 10,5 5)"}, Rows(rs, "POINT_ID", "LINK_ID", ""))
        rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), P("down.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.DownStream, Nothing, ""))
        ' Downstream gives only the lower 2 units of link 2; link 3 flows into (5 0) and is not
        ' downstream of the point.
        Assert.Equal({"2 2 LINESTRING (5 2,5 0)"}, Rows(rs, "LINK_ID", "COST", ""))
        ' The barrier at (2 7) lies 0.71 from link 0 and stops the trace there, leaving links 2
        ' and 1.
        rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), P("bar.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.UpStream, PointLayer("POINT (2 7)"), ""))
        Assert.Equal({"2", "1"}, Rows(rs, "LINK_ID"))
    End Sub

    <Fact>
    Public Sub ClassifyWritesTheShreveMagnitudeOfEachLink()
        ' Source links 0, 1 and 3 get 1, and link 2 below the confluence of 0 and 1 gets 1 + 1 =
        ' 2.
        Dim rs = Written(DataSelectors.vdnSDNClassifyStreams(Streams(), P("shreve.shp"), AlneRix.CYVOVOOutRun.StreamClassification.Shreve))
        Assert.Equal({"0 1", "1 1", "2 2", "3 1"}, Rows(rs, "LINK_ID", "STREAM_ORD"))
        ' ClassicOrder returns Nothing.
        Assert.Null(DataSelectors.vdnSDNClassifyStreams(Streams(), P("classic.shp"), AlneRix.CYVOVOOutRun.StreamClassification.ClassicOrder))
    End Sub

End Class
