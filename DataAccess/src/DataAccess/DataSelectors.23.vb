Option Strict On

Imports GalneVio
Imports GalneVio.SDNAlgorithms
Imports OSGeo.OGR

' Workers of DataSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module DataSelectors

    ''' <summary>
    ''' Writes the sinks to sSinksLayerName and a catchment id for each link; bariersLayer may be Nothing.
    ''' The sinks are the vertices no link leaves (SDNFindPourPointsAlgorithm), numbered CATCH_ID 1,
    ''' 2 ... in the network's vertex order; each link gets the CATCH_ID of the sink it drains to
    ''' (SDNDelineateCatchmentsAlgorithm) and its LINK_ID (its record in the network's source).
    ''' A barrier point cuts the stream where it snaps (the nearest link, as GalneVio snaps without
    ''' a tolerance): the water above it has its own sink there, the cut link's lower part keeps the
    ''' catchment below. Outputs take the network source's SRS when it opens. Nothing when the
    ''' network has no link.
    ''' </summary>
    Public Function DelineateCatchment(ByVal dsNet As GalneVio.Network, ByVal sOutFName As String,
                                       ByVal sSinksLayerName As String, ByVal bariersLayer As DatasetHandle) As DatasetHandle
        Dim cutLinks As New List(Of NetworkEdge)
        If bariersLayer IsNot Nothing Then
            bariersLayer.ActiveLayer.ResetReading()
            Dim f As Feature = bariersLayer.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                    Dim iCut As Integer = dsNet.AddPseudoVertex(New PointD(g.GetX(0), g.GetY(0)))
                    If iCut >= 0 Then
                        Dim below As List(Of NetworkEdge) = dsNet.Graph.OutEdges(iCut).ToList()
                        For Each e As NetworkEdge In below
                            dsNet.RemoveEdge(e)
                        Next
                        cutLinks.AddRange(below)
                    End If
                End If
                f.Dispose()
                f = bariersLayer.ActiveLayer.GetNextFeature()
            End While
        End If
        If dsNet.Graph.EdgeCount + cutLinks.Count = 0 Then Return Nothing

        Dim sinks As New Dictionary(Of Integer, Object)
        For Each v As Integer In New SDNFindPourPointsAlgorithm(dsNet).Execute().OrderBy(Function(x) x)
            sinks.Add(v, sinks.Count + 1)
        Next
        Dim catchments As Dictionary(Of Polyline, Object) = New SDNDelineateCatchmentsAlgorithm(dsNet).Execute(sinks)
        ' A cut link's lower part drains where the link below it (or the sink at its end) does.
        For Each e As NetworkEdge In cutLinks
            Dim below As IEnumerable(Of NetworkEdge) = dsNet.Graph.OutEdges(e.Target).Where(Function(x) catchments.ContainsKey(x.Polyline))
            catchments(e.Polyline) = If(below.Any(), catchments(below.First().Polyline), If(sinks.ContainsKey(e.Target), sinks(e.Target), 0))
        Next

        Dim oSrs As OSGeo.OSR.SpatialReference = Nothing
        Dim hSource As DatasetHandle = If(String.IsNullOrEmpty(dsNet.Params.DataSourceFullPath), Nothing, DatasetHandle.OpenDataset(dsNet.Params.DataSourceFullPath, ""))
        If hSource IsNot Nothing Then oSrs = hSource.ActiveLayer.GetSpatialRef()

        Dim hSinks As DatasetHandle = DatasetHandle.CreateOutput(sSinksLayerName, wkbGeometryType.wkbPoint, oSrs)
        Dim hOut As DatasetHandle = If(hSinks Is Nothing, Nothing, DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, oSrs))
        If hSource IsNot Nothing Then hSource.Dataset.Dispose()
        If hSinks Is Nothing Then Return Nothing
        hSinks.ActiveLayer.CreateField(New FieldDefn("CATCH_ID", FieldType.OFTInteger), 1)
        For Each s As KeyValuePair(Of Integer, Object) In sinks
            Using oPoint As New Geometry(wkbGeometryType.wkbPoint)
                oPoint.AddPoint_2D(dsNet.GetVertexAt(s.Key).Point.X, dsNet.GetVertexAt(s.Key).Point.Y)
                RouteNetWrite(hSinks, oPoint, "CATCH_ID", CInt(s.Value))
            End Using
        Next
        hSinks.ActiveLayer.Dispose()
        hSinks.Dataset.Dispose()

        If hOut Is Nothing Then Return Nothing
        hOut.ActiveLayer.CreateField(New FieldDefn("LINK_ID", FieldType.OFTInteger), 1)
        hOut.ActiveLayer.CreateField(New FieldDefn("CATCH_ID", FieldType.OFTInteger), 1)
        For Each c As KeyValuePair(Of Polyline, Object) In catchments.OrderBy(Function(x) x.Key.DataIndex)
            Using oLine As Geometry = RouteNetLine(c.Key.Points)
                RouteNetWrite(hOut, oLine, "LINK_ID", c.Key.DataIndex, "CATCH_ID", CInt(c.Value))
            End Using
        Next
        Return hOut
    End Function

End Module
End Namespace
