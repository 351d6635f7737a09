Option Strict On

Imports OSGeo.OGR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Drops duplicate geometries of the source, or those duplicating pReferenceDS (may be Nothing); the entry passes 0 as dTolerance.
    ''' Without a reference the first of equal geometries stays. Geometries are equal when they cover
    ''' the same points (in any vertex order); with a tolerance above 0, when each lies within
    ''' dTolerance of the other.
    ''' Features without a geometry are kept.
    ''' </summary>
    Public Function ABRemoveDuplicatesLinearFeatures(ByVal pSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                     ByVal dTolerance As Double, ByVal sAlgOption As String,
                                                     ByVal pReferenceDS As DatasetHandle) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pSourceDS.ActiveLayer.GetGeomType(), pSourceDS.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pSourceDS)
        ' Equal geometries have equal envelopes, so only those are compared; a tolerance puts all in one group.
        Dim seen As New Dictionary(Of String, List(Of Geometry))
        Dim keyOf As Func(Of Geometry, String) =
            Function(g)
                If dTolerance > 0 Then Return String.Empty
                Dim e As New OSGeo.OGR.Envelope()
                g.GetEnvelope(e)
                Return String.Join(" ", {e.MinX, e.MaxX, e.MinY, e.MaxY}.Select(Function(v) v.ToString("R", Globalization.CultureInfo.InvariantCulture)))
            End Function
        Dim isSeen As Func(Of Geometry, Boolean) =
            Function(g)
                Dim group As List(Of Geometry) = Nothing
                If Not seen.TryGetValue(keyOf(g), group) Then Return False
                If dTolerance > 0 Then Return group.Any(Function(o) o.Buffer(dTolerance).Contains(g) AndAlso g.Buffer(dTolerance).Contains(o))
                Return group.Any(Function(o) g.Within(o) AndAlso o.Within(g))
            End Function
        Dim remember As Action(Of Geometry) =
            Sub(g)
                Dim sKey As String = keyOf(g)
                If Not seen.ContainsKey(sKey) Then seen(sKey) = New List(Of Geometry)
                seen(sKey).Add(g.Clone())
            End Sub
        If pReferenceDS IsNot Nothing Then
            pReferenceDS.ActiveLayer.ResetReading()
            Dim r As Feature = pReferenceDS.ActiveLayer.GetNextFeature()
            While r IsNot Nothing
                If r.GetGeometryRef() IsNot Nothing Then remember(r.GetGeometryRef())
                r.Dispose()
                r = pReferenceDS.ActiveLayer.GetNextFeature()
            End While
        End If
        pSourceDS.ActiveLayer.ResetReading()
        Dim f As Feature = pSourceDS.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g Is Nothing OrElse Not isSeen(g) Then
                If g IsNot Nothing AndAlso pReferenceDS Is Nothing Then remember(g)
                FeatureGenerator.WriteGeneratedFeature(hOut, g, f)
            End If
            f.Dispose()
            f = pSourceDS.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

End Module
End Namespace
