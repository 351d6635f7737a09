Option Strict On

Imports GalneVio
Imports GalneVio.SDNAlgorithms
Imports OSGeo.OGR

' Workers of DataSelectors that the entry points of AlneRix/CYVOVOOutRun.22.vb call.

Namespace DataAccess
Partial Module DataSelectors

    ''' <summary>
    ''' Writes the sinks (pour points) of the stream network: the nodes no link flows out of
    ''' (SDNFindPourPointsAlgorithm), one point each with NODE_ID (the network's node number).
    ''' </summary>
    Public Function vdnSDNFindSinks(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Return SdnWriteNodes(theNetwork, sOutFName, New SDNFindPourPointsAlgorithm(theNetwork).Execute())
    End Function

    ''' <summary>
    ''' Writes the sources of the stream network: the nodes no link flows into
    ''' (SDNFindSourcesAlgorithm), one point each with NODE_ID.
    ''' </summary>
    Public Function vdnSDNFindSources(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Return SdnWriteNodes(theNetwork, sOutFName, New SDNFindSourcesAlgorithm(theNetwork).Execute())
    End Function

    ''' <summary>
    ''' Writes the links that form loops in the stream network (SDNLoopCheck.GetLoopPolylines: for
    ''' each node reached twice, a route that leaves it and comes back): one line per link of each
    ''' loop with LOOP_ID (1, 2, ...) and LINK_ID (the link's record). An empty layer when there is
    ''' no loop.
    ''' </summary>
    Public Function vdnSDNCheckForLoops(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Dim loops = New SDNLoopCheck(theNetwork).GetLoopPolylines().ToList()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, Nothing)
        If hOut Is Nothing Then Return Nothing
        For i As Integer = 0 To loops.Count - 1
            For Each r As PolylineResult In loops(i).Item2
                RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "LOOP_ID", i + 1, "LINK_ID", r.ID)
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Traces the stream network up- or downstream from each point within the tolerance of a link
    ''' (SDNTraceStreamAlgorithm from the point snapped onto the link), after the barriers took
    ''' their links out: the entry passes "" as sOption, the barriers' direction field, so a
    ''' barrier blocks its link. One line per link (or part, from a point inside a link) reached
    ''' from each point with POINT_ID (the point's feature id), LINK_ID and COST. Nothing when no
    ''' point lies on the network.
    ''' </summary>
    Public Function vdnSDNTraverseNetwork(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                          ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                          ByVal direction As GalneVio.SDNAlgorithms.SDNTraceDirection,
                                          ByVal vBarrierLayer As DatasetHandle, ByVal sOption As String) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, vBarrierLayer, sOption, tolerance)
        Dim stops As List(Of RouteNetStop) = RouteNetStops(theNetwork, vPtLayer, tolerance)
        If stops.Count = 0 Then Return Nothing
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, vPtLayer.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each s As RouteNetStop In stops
            For Each r As PolylineResult In New SDNTraceStreamAlgorithm(theNetwork).Execute(s.Vertex, direction)
                RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "POINT_ID", s.Fid, "LINK_ID", r.ID, "COST", r.Cost)
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Writes the stream links with their Strahler or Shreve order (SDNStreamClassifyStrahler,
    ''' SDNStreamClassifyShreve): one line per link with LINK_ID and STREAM_ORD. Nothing for
    ''' another classification.
    ''' </summary>
    Public Function vdnSDNClassifyStreams(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                          ByVal classification As AlneRix.CYVOVOOutRun.StreamClassification) As DatasetHandle
        Dim links As IEnumerable(Of PolylineResult)
        Select Case classification
            Case AlneRix.CYVOVOOutRun.StreamClassification.Shreve
                links = New SDNStreamClassifyShreve(theNetwork).Execute()
            Case AlneRix.CYVOVOOutRun.StreamClassification.Strahler
                links = New SDNStreamClassifyStrahler(theNetwork).Execute()
            Case Else
                Return Nothing
        End Select
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, Nothing)
        If hOut Is Nothing Then Return Nothing
        For Each r As PolylineResult In links.OrderBy(Function(l) l.ID)
            RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "LINK_ID", r.ID, "STREAM_ORD", CInt(r.Attribute))
        Next
        Return hOut
    End Function

    ''' <summary>The network's nodes as points with NODE_ID.</summary>
    Private Function SdnWriteNodes(ByVal theNetwork As Network, ByVal sOutFName As String, ByVal nodes As IEnumerable(Of Integer)) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, Nothing)
        If hOut Is Nothing Then Return Nothing
        For Each v As Integer In nodes.OrderBy(Function(n) n)
            Dim p As New Geometry(wkbGeometryType.wkbPoint)
            p.AddPoint_2D(theNetwork.GetVertexAt(v).Point.X, theNetwork.GetVertexAt(v).Point.Y)
            RouteNetWrite(hOut, p, "NODE_ID", v)
        Next
        Return hOut
    End Function

End Module
End Namespace
