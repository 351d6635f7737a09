Option Strict On

Imports GalneVio
Imports GalneVio.SOLDETIXAlgorithms
Imports OSGeo.OGR

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.22.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Writes the zone of influence of each point up to the cut-off: the network's links (whole,
    ''' or cut where the cost runs out) that the point reaches within its cut-off, the point's
    ''' cutoffFieldName value when that is a field of the points layer, else cutoffCosts. Without
    ''' overlapsAllowed each vertex goes to the point that reaches it with the most cost to spare
    ''' (a partition, InfluenceZoneAlgorithm with all points); with it each point's zone stands
    ''' alone. bOption (the entry passes False) adds the parts no point reaches, with POINT_ID -1.
    ''' One line per part with POINT_ID (the point's feature id), LINK_ID (the link's record) and
    ''' COST. Nothing when no point lies within the tolerance of the network.
    ''' </summary>
    Public Function vdnPartitionNetwork(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                        ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                        ByVal cutoffCosts As Double, ByVal cutoffFieldName As String,
                                        ByVal vBarrierLayer As DatasetHandle, ByVal barriersDirectionField As String,
                                        ByVal overlapsAllowed As Boolean, ByVal bOption As Boolean) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, vBarrierLayer, barriersDirectionField, tolerance)
        Dim stops As List(Of RouteNetStop) = RouteNetStops(theNetwork, vPtLayer, tolerance)
        If stops.Count = 0 Then Return Nothing
        Dim iCutoff As Integer = vPtLayer.ActiveLayer.FindFieldIndex(If(cutoffFieldName, ""), 0)
        Dim cutoff As Func(Of RouteNetStop, Double) = Function(s) If(iCutoff >= 0, s.Feature.GetFieldAsDouble(iCutoff), cutoffCosts)
        Dim zones As New InfluenceZoneAlgorithm(theNetwork)
        For i As Integer = 0 To stops.Count - 1
            zones.Execute(stops(i).Vertex, cutoff(stops(i)), New NetworkInfluenceZone(i))
        Next

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, vPtLayer.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For i As Integer = 0 To stops.Count - 1
            Dim zone As InfluenceZoneAlgorithm = zones
            If overlapsAllowed Then
                zone = New InfluenceZoneAlgorithm(theNetwork)
                zone.Execute(stops(i).Vertex, cutoff(stops(i)), New NetworkInfluenceZone(i))
            End If
            For Each r As PolylineResult In zone.GetInfluenceZoneArea(New NetworkInfluenceZone(i)).Polylines
                RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "POINT_ID", stops(i).Fid, "LINK_ID", r.ID, "COST", r.Cost)
            Next
        Next
        If bOption Then
            For Each r As PolylineResult In zones.GetNoMansLand().Polylines
                RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "POINT_ID", -1, "LINK_ID", r.ID, "COST", r.Cost)
            Next
        End If
        Return hOut
    End Function

    ''' <summary>
    ''' Writes the network links that no point reaches (UnreachableZonesAlgorithm from the points
    ''' snapped within the tolerance, after the barriers took their edges out): one line per link,
    ''' or per part where a point split it, with LINK_ID (the link's record).
    ''' </summary>
    Public Function vdnIdentifyUnreachableLinks(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                                ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                                ByVal vBarrierLayer As DatasetHandle,
                                                ByVal barriersDirectionField As String) As DatasetHandle
        RouteNetBlockBarriers(theNetwork, vBarrierLayer, barriersDirectionField, tolerance)
        Dim sources As IEnumerable(Of Integer) = RouteNetStops(theNetwork, vPtLayer, tolerance).Select(Function(s) s.Vertex)
        Dim links As IEnumerable(Of PolylineResult) = New UnreachableZonesAlgorithm(theNetwork).FindUnreachablePolylines(sources.ToList())

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, vPtLayer.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each r As PolylineResult In links
            RouteNetWrite(hOut, RouteNetLine(r.GraphicPolyline.Points), "LINK_ID", r.ID)
        Next
        Return hOut
    End Function

End Module
End Namespace
