Imports System.IO
Imports DataAccess
Imports GalneVio
Imports OSGeo.OGR
Imports Xunit

''' <summary>
''' Workers of CYVOVOOutRun.22.vb (issue 29), called as their entry points call them behind the
''' licence gate, on networks written to and read back from GalneVio's network file: partition
''' network, unreachable links, and on stream networks sinks, sources, loops, traverse, classify.
''' </summary>
Public Class Jobs29Tests
    Private ReadOnly _dir As String = NewFolder()

    Private Function Out(ByVal sName As String) As String
        Return Path.Combine(_dir, sName)
    End Function

    Private Function Points(ByVal ParamArray items() As String) As DatasetHandle
        Return OpenLayer(Out(Path.GetRandomFileName() & ".shp"), wkbGeometryType.wkbPoint, items)
    End Function

    ''' <summary>A network of links "x y,x y" (cost = length; two-way on a road network, downstream on a stream network) through its file.</summary>
    Private Function Net(ByVal eType As NetworkType, ByVal ParamArray links() As String) As Network
        Dim n As New Network(New NetworkParams With {.NetworkType = eType})
        For i As Integer = 0 To links.Length - 1
            Dim pts() As PointD = links(i).Split(","c).Select(Function(p) New PointD(Val(p.Split(" "c)(0)), Val(p.Split(" "c)(1)))).ToArray()
            Dim pl As New Polyline(pts, i)
            n.AddEdge(n.AddVertex(New NetworkVertex(pts(0))), n.AddVertex(New NetworkVertex(pts(pts.Length - 1))), pl.GetLength(), eType = NetworkType.Road, pl)
        Next
        Dim sFile As String = Out(Path.GetRandomFileName() & ".net")
        NetworkStore.WriteNetwork(n, sFile)
        Return NetworkStore.ReadNetwork(sFile)
    End Function

    ''' <summary>Streams flowing down into (5 0): two sources join at (5 5), one more joins at the mouth.</summary>
    Private Function Streams() As Network
        Return Net(NetworkType.SDN, "0 10,5 5", "10 10,5 5", "5 5,5 0", "10 0,5 0")
    End Function

    <Fact>
    Public Sub PartitionSharesTheLinksOutUnlessOverlapsAreAllowed()
        Dim road As String() = {"0 0,10 0", "10 0,20 0", "20 0,30 0"}
        Dim pts As DatasetHandle = Points("POINT (0 0)|cut=5", "POINT (30 1)|cut=12")
        Dim rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), Out("field.shp"), pts, 2, 1000000000.0, "cut", Nothing, "", False, False))
        Assert.Equal({"0 0 5 LINESTRING (0 0,5 0)", "1 1 2 LINESTRING (20 0,18 0)", "1 2 10 LINESTRING (30 0,20 0)"}, Jobs28Tests.Rows(rs, "POINT_ID", "LINK_ID", "COST", ""))
        ' With 25 each, the middle link is cut where both points arrive with the same cost to spare.
        rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), Out("part.shp"), pts, 2, 25, "", Nothing, "", False, False))
        Assert.Equal({"0 10", "0 5", "1 5", "1 10"}, Jobs28Tests.Rows(rs, "POINT_ID", "COST"))
        rs = Written(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), Out("over.shp"), pts, 2, 25, "", Nothing, "", True, False))
        Assert.Equal({"0 10", "0 10", "0 5", "1 5", "1 10", "1 10"}, Jobs28Tests.Rows(rs, "POINT_ID", "COST"))
        Assert.Null(OdMatrixSelectors.vdnPartitionNetwork(Net(NetworkType.Road, road), Out("none.shp"), Points("POINT (15 9)"), 2, 25, "", Nothing, "", False, False))
    End Sub

    <Fact>
    Public Sub UnreachableLinksAreThoseNoPointReachesPastTheBarriers()
        Dim road As String() = {"0 0,10 0", "10 0,20 0", "20 0,30 0", "50 0,60 0"}
        Dim pts As DatasetHandle = Points("POINT (5 1)")
        Dim rs = Written(OdMatrixSelectors.vdnIdentifyUnreachableLinks(Net(NetworkType.Road, road), Out("u.shp"), pts, 2, Nothing, ""))
        Assert.Equal({"3 LINESTRING (50 0,60 0)"}, Jobs28Tests.Rows(rs, "LINK_ID", ""))
        rs = Written(OdMatrixSelectors.vdnIdentifyUnreachableLinks(Net(NetworkType.Road, road), Out("b.shp"), pts, 2, Points("POINT (15 1)"), ""))
        Assert.Equal({"2", "3"}, Jobs28Tests.Rows(rs, "LINK_ID"))
    End Sub

    <Fact>
    Public Sub SinksAndSourcesAreTheNodesWithNoOutflowOrNoInflow()
        Assert.Equal({"3 POINT (5 0)"}, Jobs28Tests.Rows(Written(DataSelectors.vdnSDNFindSinks(Streams(), Out("sinks.shp"))), "NODE_ID", ""))
        Assert.Equal({"POINT (0 10)", "POINT (10 10)", "POINT (10 0)"}, Jobs28Tests.Rows(Written(DataSelectors.vdnSDNFindSources(Streams(), Out("src.shp"))), ""))
    End Sub

    <Fact>
    Public Sub LoopsAreWrittenLinkByLinkAndNoneInATree()
        Dim rs = Written(DataSelectors.vdnSDNCheckForLoops(Net(NetworkType.SDN, "0 0,10 0", "10 0,5 5", "5 5,0 0", "0 0,0 -5"), Out("loop.shp")))
        Assert.Equal({"1 0", "1 1", "1 2"}, Jobs28Tests.Rows(rs, "LOOP_ID", "LINK_ID"))
        Assert.Empty(Written(DataSelectors.vdnSDNCheckForLoops(Streams(), Out("tree.shp"))))
    End Sub

    <Fact>
    Public Sub TraverseGoesUpOrDownFromThePointInsideALinkAndStopsAtBarriers()
        Dim pts As DatasetHandle = Points("POINT (6 2)")
        Dim rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), Out("up.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.UpStream, Nothing, ""))
        Assert.Equal({"0 2 LINESTRING (5 5,5 2)", "0 0 LINESTRING (0 10,5 5)", "0 1 LINESTRING (10 10,5 5)"}, Jobs28Tests.Rows(rs, "POINT_ID", "LINK_ID", ""))
        rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), Out("down.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.DownStream, Nothing, ""))
        Assert.Equal({"2 2 LINESTRING (5 2,5 0)"}, Jobs28Tests.Rows(rs, "LINK_ID", "COST", ""))
        rs = Written(DataSelectors.vdnSDNTraverseNetwork(Streams(), Out("bar.shp"), pts, 2, SDNAlgorithms.SDNTraceDirection.UpStream, Points("POINT (2 7)"), ""))
        Assert.Equal({"2", "1"}, Jobs28Tests.Rows(rs, "LINK_ID"))
    End Sub

    <Fact>
    Public Sub ClassifyWritesTheShreveMagnitudeOfEachLink()
        Dim rs = Written(DataSelectors.vdnSDNClassifyStreams(Streams(), Out("shreve.shp"), AlneRix.CYVOVOOutRun.StreamClassification.Shreve))
        Assert.Equal({"0 1", "1 1", "2 2", "3 1"}, Jobs28Tests.Rows(rs, "LINK_ID", "STREAM_ORD"))
        Assert.Null(DataSelectors.vdnSDNClassifyStreams(Streams(), Out("classic.shp"), AlneRix.CYVOVOOutRun.StreamClassification.ClassicOrder))
    End Sub

End Class
