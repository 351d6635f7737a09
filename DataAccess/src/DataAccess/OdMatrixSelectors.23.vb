Option Strict On

Imports GalneVio
Imports GalneVio.SOLDETIXAlgorithms
Imports OSGeo.OGR

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Writes the service area of each point up to the cut-off, optionally with the unreached areas.
    ''' The points within the tolerance of the network are its centres (InfluenceZoneAlgorithm):
    ''' each reaches the network up to its cut-off, its value of cutoffFieldName when that is a
    ''' field of the points layer, else cutoffCosts; where areas meet, the part of the network goes
    ''' to the centre with the most cut-off left there. One multi-line per centre with CENTER_ID
    ''' (the point's feature id), CUTOFF and LENGTH; with bAddUnreachedAreas one more with
    ''' CENTER_ID -1 for the parts no centre reaches. Barriers take edges out as in
    ''' RouteNetBlockBarriers. Nothing when no centre reaches the network.
    ''' </summary>
    Public Function ServiceAreaCenters(ByVal dsNet As GalneVio.Network, ByVal sOutFName As String,
                                       ByVal pointsLayer As DatasetHandle, ByVal tolerance As Double,
                                       ByVal cutoffCosts As Double, ByVal cutoffFieldName As String,
                                       ByVal bariersLayer As DatasetHandle, ByVal barriersDirectionField As String,
                                       ByVal bAddUnreachedAreas As Boolean) As DatasetHandle
        RouteNetBlockBarriers(dsNet, bariersLayer, barriersDirectionField, tolerance)
        Dim centres As List(Of RouteNetStop) = RouteNetStops(dsNet, pointsLayer, tolerance)
        Dim iCutoff As Integer = pointsLayer.ActiveLayer.FindFieldIndex(If(cutoffFieldName, ""), 0)
        Dim cutoffOf As Func(Of RouteNetStop, Double) = Function(s) If(iCutoff >= 0, s.Feature.GetFieldAsDouble(iCutoff), cutoffCosts)
        Dim zones As New InfluenceZoneAlgorithm(dsNet)
        For i As Integer = 0 To centres.Count - 1
            zones.Execute(centres(i).Vertex, cutoffOf(centres(i)), New NetworkInfluenceZone(i))
        Next

        Dim areas As New List(Of Tuple(Of Integer, Double, Geometry))
        For i As Integer = 0 To centres.Count - 1
            Dim g As Geometry = ServiceAreaLines(zones.GetInfluenceZoneArea(New NetworkInfluenceZone(i)))
            If g IsNot Nothing Then areas.Add(Tuple.Create(centres(i).Fid, cutoffOf(centres(i)), g))
        Next
        If areas.Count = 0 Then Return Nothing
        If bAddUnreachedAreas Then
            Dim g As Geometry = ServiceAreaLines(zones.GetNoMansLand())
            If g IsNot Nothing Then areas.Add(Tuple.Create(-1, 0.0, g))
        End If

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbMultiLineString, pointsLayer.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each a In areas
            RouteNetWrite(hOut, a.Item3, "CENTER_ID", a.Item1, "CUTOFF", a.Item2, "LENGTH", a.Item3.Length())
        Next
        Return hOut
    End Function

    ''' <summary>The lines of an influence zone as one multi-line; Nothing when it has none.</summary>
    Private Function ServiceAreaLines(ByVal zone As InfluenceZoneResult) As Geometry
        Dim g As New Geometry(wkbGeometryType.wkbMultiLineString)
        For Each r As PolylineResult In zone.Polylines
            If r.GraphicPolyline IsNot Nothing AndAlso r.GraphicPolyline.Count > 1 Then g.AddGeometryDirectly(RouteNetLine(r.GraphicPolyline.Points))
        Next
        Return If(g.GetGeometryCount() > 0, g, Nothing)
    End Function

End Module
End Namespace
