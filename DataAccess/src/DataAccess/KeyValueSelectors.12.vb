Option Strict On

Imports AlneRix.TGeometry
Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.12.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Gives each point the address interpolated on the nearest street segment within dSearchTol,
    ''' searched in the reference's spatial reference. Every input point is written, with its
    ''' fields, the listed reference fields of its street, NEAR_FID and NEAR_DIST (the street's FID
    ''' and distance), SIDE ("L" or "R" of the street's direction) and, when sType asks for ranges,
    ''' ADDR_NUM: the number at the point's place along the street between the range's from and to
    ''' values (stepping in twos when both have the same parity). sType 34267 reads the left range
    ''' from the fields sAbbreviations holds under 34288 and 6210; 64323 the left (34291, 34296) or
    ''' right (34301, 34306) range by the point's side; any other type writes no number. A point
    ''' with no street within the tolerance keeps these fields empty. The output is in the source's
    ''' spatial reference, or the reference's without bKeepSourceSref.
    ''' </summary>
    Public Function ReversedGeocoding(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                      ByVal sOutFName As String, ByVal dSearchTol As Single, ByVal sType As String,
                                      ByVal sAbbreviations As Dictionary(Of String, String),
                                      ByVal aAdditionalFieldList As List(Of String), ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim sRanges As String() = Nothing
        If String.Equals(sType, StringDecoder.Decode(34267), StringComparison.OrdinalIgnoreCase) Then
            sRanges = {sAbbreviations(StringDecoder.Decode(34288)), sAbbreviations(StringDecoder.Decode(6210))}
        ElseIf String.Equals(sType, StringDecoder.Decode(64323), StringComparison.OrdinalIgnoreCase) Then
            sRanges = {34291, 34296, 34301, 34306}.Select(Function(k) sAbbreviations(StringDecoder.Decode(k))).ToArray()
        End If
        Dim oSrcSrs As SpatialReference = srcFeatLay.ActiveLayer.GetSpatialRef()
        Dim oRefSrs As SpatialReference = refFeatLay.ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, srcFeatLay.ActiveLayer.GetGeomType(), If(bKeepSourceSref, oSrcSrs, oRefSrs))
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(srcFeatLay)
        AttributeTransferTool.AddListedFields(hOut, refFeatLay, aAdditionalFieldList)
        Dim iFid As Integer = LinePartTools.AddField(hOut, "NEAR_FID", FieldType.OFTInteger)
        Dim iDist As Integer = LinePartTools.AddField(hOut, "NEAR_DIST", FieldType.OFTReal)
        Dim iSide As Integer = LinePartTools.AddField(hOut, "SIDE", FieldType.OFTString)
        Dim iAddr As Integer = If(sRanges Is Nothing, -1, LinePartTools.AddField(hOut, "ADDR_NUM", FieldType.OFTInteger))

        Dim oStreets As New ReferenceLineTools(refFeatLay, oRefSrs)
        Dim ct As CoordinateTransformation = LinePartTools.Transformation(oSrcSrs, oRefSrs)
        srcFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = srcFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, o)
                Dim g As Geometry = ReferenceLineTools.GeometryIn(f, ct)
                If g IsNot Nothing Then
                    Dim q As PointD = ReferenceLineTools.EndPoints(g)(0)
                    Dim dDist As Double
                    Dim s As ReferenceLineTools.Segment = oStreets.Nearest(q, dSearchTol, dDist)
                    If s IsNot Nothing Then
                        Dim oStreet As Feature = oStreets.Features(s.Owner)
                        AttributeTransferTool.CopyListedFields(oStreet, o, aAdditionalFieldList)
                        o.SetField(iFid, CInt(oStreet.GetFID()))
                        o.SetField(iDist, dDist)
                        Dim bRight As Boolean = s.Line.Locate(q) = LineLocation.Right
                        o.SetField(iSide, If(bRight, "R", "L"))
                        If sRanges IsNot Nothing Then
                            Dim k As Integer = If(bRight AndAlso sRanges.Length = 4, 2, 0)
                            Dim iFrom As Integer = oStreet.GetFieldIndex(sRanges(k))
                            Dim iTo As Integer = oStreet.GetFieldIndex(sRanges(k + 1))
                            If iFrom >= 0 AndAlso iTo >= 0 AndAlso oStreet.IsFieldSetAndNotNull(iFrom) AndAlso oStreet.IsFieldSetAndNotNull(iTo) Then
                                Dim dLength As Double = oStreets.Lengths(s.Owner)
                                Dim t As Double = If(dLength > 0, s.Along(q) / dLength, 0)
                                o.SetField(iAddr, ReferenceLineTools.InterpolateHouseNumber(oStreet.GetFieldAsDouble(iFrom), oStreet.GetFieldAsDouble(iTo), t))
                            End If
                        End If
                    End If
                    If bKeepSourceSref Then
                        o.SetGeometry(f.GetGeometryRef())
                    Else
                        o.SetGeometry(g)
                    End If
                End If
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = srcFeatLay.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Draws a line from each end point of every input feature (a line's first and last vertex, a
    ''' point itself) to the nearest point of the nearest reference line within dSearchTol: the foot
    ''' of the perpendicular, or the line's vertex where the foot falls past a segment's end. An end
    ''' already on a line gets none. Lines carry the input feature's fields and, in
    ''' sOutIDLinkFieldName, the reference line's FID; they are in the source's spatial reference,
    ''' or the reference's without bKeepSourceSref. sInFromDateFieldName (the step's group tag) is
    ''' not used.
    ''' </summary>
    Public Function PerpendicularsToPolylines(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                              ByVal sOutFName As String, ByVal dSearchTol As Single,
                                              ByVal bKeepSourceSref As Boolean, ByVal sOutIDLinkFieldName As String,
                                              ByVal sInFromDateFieldName As String) As DatasetHandle
        Dim oSrcSrs As SpatialReference = srcFeatLay.ActiveLayer.GetSpatialRef()
        Dim oRefSrs As SpatialReference = refFeatLay.ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, If(bKeepSourceSref, oSrcSrs, oRefSrs))
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(srcFeatLay)
        Dim iLink As Integer = LinePartTools.AddField(hOut, sOutIDLinkFieldName, FieldType.OFTInteger)

        Dim oLines As New ReferenceLineTools(refFeatLay, oRefSrs)
        Dim ct As CoordinateTransformation = LinePartTools.Transformation(oSrcSrs, oRefSrs)
        Dim ctBack As CoordinateTransformation = If(bKeepSourceSref, LinePartTools.Transformation(oRefSrs, oSrcSrs), Nothing)
        srcFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = srcFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = ReferenceLineTools.GeometryIn(f, ct)
            If g IsNot Nothing Then
                For Each q As PointD In ReferenceLineTools.EndPoints(g)
                    Dim dDist As Double
                    Dim s As ReferenceLineTools.Segment = oLines.Nearest(q, dSearchTol, dDist)
                    If s Is Nothing OrElse dDist = 0 Then Continue For
                    Dim oFoot As PointD = s.Foot(q)
                    Using oLine As New Geometry(wkbGeometryType.wkbLineString), o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                        oLine.AddPoint_2D(q.X, q.Y)
                        oLine.AddPoint_2D(oFoot.X, oFoot.Y)
                        If ctBack IsNot Nothing Then oLine.Transform(ctBack)
                        o.SetGeometry(oLine)
                        DatasetHandle.CopyAttributes(f, o)
                        o.SetField(iLink, CInt(oLines.Features(s.Owner).GetFID()))
                        hOut.ActiveLayer.CreateFeature(o)
                    End Using
                Next
            End If
            f.Dispose()
            f = srcFeatLay.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Writes the points where each input feature meets each reference feature: where their
    ''' outlines cross or touch (a polygon's boundary, a line itself; both ends of a shared
    ''' stretch), or, for a point, the point where it lies on the other feature. Each point carries
    ''' the reference feature's FID in sOutIDLinkFieldName and, with bTransferSourceAttributes, the
    ''' input feature's fields. The output is in the input's spatial reference.
    ''' sInFromDateFieldName (the step's group tag) is not used.
    ''' </summary>
    Public Function PointIntersection(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                      ByVal sOutFName As String, ByVal bTransferSourceAttributes As Boolean,
                                      ByVal sOutIDLinkFieldName As String, ByVal sInFromDateFieldName As String) As DatasetHandle
        Dim oSrs As SpatialReference = srcFeatLay.ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, oSrs)
        If hOut Is Nothing Then Return Nothing
        If bTransferSourceAttributes Then hOut.CopyFields(srcFeatLay)
        Dim iLink As Integer = LinePartTools.AddField(hOut, sOutIDLinkFieldName, FieldType.OFTInteger)

        ' The reference features in the input's spatial reference, with their envelopes.
        Dim ct As CoordinateTransformation = LinePartTools.Transformation(refFeatLay.ActiveLayer.GetSpatialRef(), oSrs)
        Dim oRefs As New List(Of Tuple(Of Integer, Geometry, OSGeo.OGR.Envelope))
        refFeatLay.ActiveLayer.ResetReading()
        Dim r As Feature = refFeatLay.ActiveLayer.GetNextFeature()
        While r IsNot Nothing
            Dim g As Geometry = ReferenceLineTools.GeometryIn(r, ct)
            If g IsNot Nothing Then
                Dim e As New OSGeo.OGR.Envelope()
                g.GetEnvelope(e)
                oRefs.Add(Tuple.Create(CInt(r.GetFID()), g, e))
            End If
            r.Dispose()
            r = refFeatLay.ActiveLayer.GetNextFeature()
        End While

        srcFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = srcFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim e As New OSGeo.OGR.Envelope()
                g.GetEnvelope(e)
                For Each oRef As Tuple(Of Integer, Geometry, OSGeo.OGR.Envelope) In oRefs
                    If oRef.Item3.MinX > e.MaxX OrElse oRef.Item3.MaxX < e.MinX OrElse oRef.Item3.MinY > e.MaxY OrElse oRef.Item3.MaxY < e.MinY Then Continue For
                    For Each p As PointD In ReferenceLineTools.MeetingPoints(g, oRef.Item2)
                        Using oPoint As New Geometry(wkbGeometryType.wkbPoint), o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                            oPoint.AddPoint_2D(p.X, p.Y)
                            o.SetGeometry(oPoint)
                            If bTransferSourceAttributes Then DatasetHandle.CopyAttributes(f, o)
                            o.SetField(iLink, oRef.Item1)
                            hOut.ActiveLayer.CreateFeature(o)
                        End Using
                    Next
                Next
            End If
            f.Dispose()
            f = srcFeatLay.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Keeps, in reading order, each point farther than dTol from every point kept before it; a
    ''' point within dTol goes to its nearest kept point. The output (type sType, the engine's point
    ''' code, as the input must be) holds the kept points with their fields and their own FID in
    ''' sOutIDLinkFieldName. With sOutLinkName, a line layer gets a line from each dropped point to
    ''' its kept point, with the dropped point's fields and the kept point's FID in
    ''' sOutIDLinkFieldName. A link layer that cannot be written is logged under sOption (the
    ''' step's name) and left out.
    ''' </summary>
    Public Function ThinPointFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dTol As Double, ByVal sOutLinkName As String, ByVal sType As String,
                                          ByVal sOutIDLinkFieldName As String, ByVal sOption As String) As DatasetHandle
        If DatasetKind.GetDatasetType(srcFeatLay) <> sType Then Return Nothing
        Dim oSrs As SpatialReference = srcFeatLay.ActiveLayer.GetSpatialRef()
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, srcFeatLay.ActiveLayer.GetGeomType(), oSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(srcFeatLay)
        Dim iLink As Integer = LinePartTools.AddField(hOut, sOutIDLinkFieldName, FieldType.OFTInteger)
        Dim hLinks As DatasetHandle = Nothing
        Dim iLinkLink As Integer = -1
        If Not String.IsNullOrWhiteSpace(sOutLinkName) Then
            hLinks = DatasetHandle.CreateOutput(sOutLinkName, wkbGeometryType.wkbLineString, oSrs)
            If hLinks Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not create the link layer " & sOutLinkName & ". " & NativeMethods.GetLastErrorMessage(), sOption, False)
            Else
                hLinks.CopyFields(srcFeatLay)
                iLinkLink = LinePartTools.AddField(hLinks, sOutIDLinkFieldName, FieldType.OFTInteger)
            End If
        End If

        Dim oKept As New KdTree(Of Integer)(2)
        Dim oKeptFids As New List(Of Integer)
        Dim oKeptPoints As New List(Of Double())
        srcFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = srcFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            Dim p As Double() = If(g Is Nothing OrElse g.IsEmpty(), Nothing, New Double() {g.GetX(0), g.GetY(0)})
            Dim iNear As Integer = -1
            If p IsNot Nothing AndAlso oKept.Count > 0 Then
                Dim nn As AlneRix.NearestNeighbour(Of Integer) = oKept.Nearest(p, 1)
                If nn.MoveNext() AndAlso nn.Distance <= dTol Then iNear = nn.CurrentItem
            End If
            If iNear < 0 Then
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    o.SetGeometry(g)
                    DatasetHandle.CopyAttributes(f, o)
                    o.SetField(iLink, CInt(f.GetFID()))
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
                If p IsNot Nothing Then
                    oKept.Insert(p, oKeptFids.Count)
                    oKeptFids.Add(CInt(f.GetFID()))
                    oKeptPoints.Add(p)
                End If
            ElseIf hLinks IsNot Nothing Then
                Using oLine As New Geometry(wkbGeometryType.wkbLineString), o As New Feature(hLinks.ActiveLayer.GetLayerDefn())
                    oLine.AddPoint_2D(p(0), p(1))
                    oLine.AddPoint_2D(oKeptPoints(iNear)(0), oKeptPoints(iNear)(1))
                    o.SetGeometry(oLine)
                    DatasetHandle.CopyAttributes(f, o)
                    o.SetField(iLinkLink, oKeptFids(iNear))
                    hLinks.ActiveLayer.CreateFeature(o)
                End Using
            End If
            f.Dispose()
            f = srcFeatLay.ActiveLayer.GetNextFeature()
        End While
        If hLinks IsNot Nothing Then
            hLinks.ActiveLayer.Dispose()
            hLinks.Dataset.Dispose()
        End If
        Return hOut
    End Function

    ''' <summary>
    ''' What the reference-line workers above share, kept in one class so the other parts of this
    ''' partial module can name their own helpers freely: the segments of a line layer, read into
    ''' a spatial reference and indexed by their midpoints for nearest-segment searches.
    ''' </summary>
    Private NotInheritable Class ReferenceLineTools

        ''' <summary>
        ''' A segment of a reference feature (Owner is its index in Features) and the length of
        ''' that feature before the segment starts.
        ''' </summary>
        Friend NotInheritable Class Segment
            Friend Line As LineD
            Friend Owner As Integer
            Friend Offset As Double

            ''' <summary>The segment's point nearest q (its fraction clamped to the segment).</summary>
            Friend Function Foot(ByVal q As PointD) As PointD
                Dim u As Double = Fraction(q)
                Return New PointD(Line.Start.X + u * (Line.End.X - Line.Start.X), Line.Start.Y + u * (Line.End.Y - Line.Start.Y))
            End Function

            ''' <summary>The distance along the owner feature to the foot of q.</summary>
            Friend Function Along(ByVal q As PointD) As Double
                Return Offset + Fraction(q) * Line.Length
            End Function

            Private Function Fraction(ByVal q As PointD) As Double
                Dim dx As Double = Line.End.X - Line.Start.X, dy As Double = Line.End.Y - Line.Start.Y
                Dim u As Double = ((q.X - Line.Start.X) * dx + (q.Y - Line.Start.Y) * dy) / (dx * dx + dy * dy)
                Return Math.Max(0, Math.Min(1, u))
            End Function
        End Class

        ''' <summary>The reference features that have a geometry, and each one's total length.</summary>
        Friend ReadOnly Features As New List(Of Feature)
        Friend ReadOnly Lengths As New List(Of Double)
        Private ReadOnly _segments As New List(Of Segment)
        Private ReadOnly _tree As New KdTree(Of Integer)(2)
        Private _maxHalf As Double

        ''' <summary>
        ''' Reads the segments of every part of h's features (polygon rings too), in oSrs.
        ''' </summary>
        Friend Sub New(ByVal h As DatasetHandle, ByVal oSrs As SpatialReference)
            Dim ct As CoordinateTransformation = LinePartTools.Transformation(h.ActiveLayer.GetSpatialRef(), oSrs)
            h.ActiveLayer.ResetReading()
            Dim f As Feature = h.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = GeometryIn(f, ct)
                If g IsNot Nothing Then
                    Dim dLength As Double = 0
                    AddSegments(g, Features.Count, dLength)
                    Features.Add(f)
                    Lengths.Add(dLength)
                Else
                    f.Dispose()
                End If
                f = h.ActiveLayer.GetNextFeature()
            End While
        End Sub

        Private Sub AddSegments(ByVal g As Geometry, ByVal iOwner As Integer, ByRef dLength As Double)
            If g.GetGeometryCount() > 0 Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    AddSegments(g.GetGeometryRef(i), iOwner, dLength)
                Next
                Return
            End If
            For i As Integer = 1 To g.GetPointCount() - 1
                Dim s As New Segment With {.Line = New LineD(g.GetX(i - 1), g.GetY(i - 1), g.GetX(i), g.GetY(i)), .Owner = iOwner, .Offset = dLength}
                If s.Line.Length = 0 Then Continue For
                dLength += s.Line.Length
                _tree.Insert(New Double() {(s.Line.Start.X + s.Line.End.X) / 2, (s.Line.Start.Y + s.Line.End.Y) / 2}, _segments.Count)
                _segments.Add(s)
                _maxHalf = Math.Max(_maxHalf, s.Line.Length / 2)
            Next
        End Sub

        ''' <summary>
        ''' The segment nearest q within dTol (Nothing when none), and its distance; of equally near
        ''' segments, the one whose midpoint is nearer. No part of a segment lies nearer than its
        ''' midpoint's distance less the longest half-segment, so the search stops there.
        ''' </summary>
        Friend Function Nearest(ByVal q As PointD, ByVal dTol As Double, ByRef dDist As Double) As Segment
            Dim oBest As Segment = Nothing
            dDist = dTol
            If _tree.Count = 0 Then Return Nothing
            Dim nn As AlneRix.NearestNeighbour(Of Integer) = _tree.Nearest(New Double() {q.X, q.Y}, _tree.Count)
            While nn.MoveNext()
                If nn.Distance - _maxHalf > dDist Then Exit While
                Dim s As Segment = _segments(nn.CurrentItem)
                Dim d As Double = Math.Sqrt(s.Line.DistanceSquared(q))
                If d < dDist OrElse (oBest Is Nothing AndAlso d <= dDist) Then
                    oBest = s
                    dDist = d
                End If
            End While
            Return oBest
        End Function

        ''' <summary>
        ''' The end points of every linear part (the last only when it differs from the first), and
        ''' points as they are.
        ''' </summary>
        Friend Shared Function EndPoints(ByVal g As Geometry) As List(Of PointD)
            Dim oList As New List(Of PointD)
            If g.GetGeometryCount() > 0 Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    oList.AddRange(EndPoints(g.GetGeometryRef(i)))
                Next
            ElseIf g.GetPointCount() > 0 Then
                Dim n As Integer = g.GetPointCount() - 1
                oList.Add(New PointD(g.GetX(0), g.GetY(0)))
                If g.GetX(n) <> g.GetX(0) OrElse g.GetY(n) <> g.GetY(0) Then oList.Add(New PointD(g.GetX(n), g.GetY(n)))
            End If
            Return oList
        End Function

        ''' <summary>
        ''' The number a fraction t along a from-to range: in steps of two from dFrom when both ends
        ''' have the same parity (one side of a street), else the nearest whole number.
        ''' </summary>
        Friend Shared Function InterpolateHouseNumber(ByVal dFrom As Double, ByVal dTo As Double, ByVal t As Double) As Integer
            Dim d As Double = t * (dTo - dFrom)
            If dFrom <> dTo AndAlso (CLng(dTo) - CLng(dFrom)) Mod 2 = 0 Then
                Return CInt(dFrom + 2 * Math.Round(d / 2, MidpointRounding.AwayFromZero))
            End If
            Return CInt(Math.Round(dFrom + d, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>
        ''' The distinct points where two geometries' outlines meet (a point meets the other's whole
        ''' geometry): points of their intersection, and both ends of each shared stretch.
        ''' </summary>
        Friend Shared Function MeetingPoints(ByVal a As Geometry, ByVal b As Geometry) As List(Of PointD)
            Dim la As Geometry = If(a.GetDimension() = 2 AndAlso b.GetDimension() > 0, a.Boundary(), a)
            Dim lb As Geometry = If(b.GetDimension() = 2 AndAlso a.GetDimension() > 0, b.Boundary(), b)
            Dim oPoints As New List(Of PointD)
            Dim x As Geometry = la.Intersection(lb)
            If x Is Nothing Then Return oPoints
            For Each p As PointD In EndPoints(x)
                If Not oPoints.Contains(p) Then oPoints.Add(p)
            Next
            Return oPoints
        End Function

        ''' <summary>A copy of the feature's geometry transformed by ct (when given); Nothing when it has none.</summary>
        Friend Shared Function GeometryIn(ByVal f As Feature, ByVal ct As CoordinateTransformation) As Geometry
            If f.GetGeometryRef() Is Nothing OrElse f.GetGeometryRef().IsEmpty() Then Return Nothing
            Dim g As Geometry = f.GetGeometryRef().Clone()
            If ct IsNot Nothing Then g.Transform(ct)
            Return g
        End Function

    End Class

End Module
End Namespace
