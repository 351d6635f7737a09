Option Strict On

Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.14.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ' Criteria of SplitPolylines (the basic split wizard's CYVOVOConst.Crit* keys): at the nodes
    ' where the lines cross or touch each other or themselves; into pieces of at most N vertices;
    ' of at most N segments; of the given length (the last piece keeps the rest); into the most
    ' equal pieces that are each at least the given length.
    Friend Const SplitCritNodes As String = "nodes"
    Friend Const SplitCritVertices As String = "vertices"
    Friend Const SplitCritSegments As String = "segments"
    Friend Const SplitCritLengthEq As String = "length"
    Friend Const SplitCritLengthGT As String = "minlength"

    ' Field rule of the split workers (the split wizard's " <= "): the value is shared among the
    ' pieces by their share of the line's length. A rule that ends in a partner field after "=" or
    ' "/" (the wizards' paired fields) makes the two a from-to range interpolated along the line;
    ' any other rule, and a field with no rule, copies the value to every piece.
    Friend Const SplitRuleByLength As String = "<="

    ' Start positions of FlipPolylinesBasedOnPoint (the flip wizard's Core.GeoConst.mit_* keys): the
    ' line is turned so that it starts at its upper-left, lower-left, upper-right or lower-right
    ' end, or at its eastern, western, southern or northern end.
    Friend Const FlipStartUpperLeft As String = "US"
    Friend Const FlipStartLowerLeft As String = "LS"
    Friend Const FlipStartUpperRight As String = "UE"
    Friend Const FlipStartLowerRight As String = "LE"
    Friend Const FlipStartEast As String = "E"
    Friend Const FlipStartWest As String = "W"
    Friend Const FlipStartSouth As String = "S"
    Friend Const FlipStartNorth As String = "N"

    ' The snap wizard's words: what of the source moves ("vertices", "nodes" = end vertices only,
    ' "edges" = vertices, and reference vertices near an edge are put into it) and what it snaps to
    ' ("vertices" or "edges" of the reference lines).
    Private Const SnapWhatNodes As String = "nodes"
    Private Const SnapWhatEdges As String = "edges"
    Private Const SnapToEdges As String = "edges"

    ''' <summary>
    ''' Joins contour lines whose open ends lie at most dMaxGapToFill apart and carry the same value
    ''' in sElevationField: the nearest pairs of ends first, each end at most once, so that pieces
    ''' of one contour become one line and a contour whose two ends meet is closed. Each written
    ''' line carries the fields of the first input line (in reading order) it holds; lines of
    ''' multi-part features are joined as separate lines. Nothing when the field is not in the input.
    ''' </summary>
    Public Function CleanContourGaps(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal sElevationField As String, ByVal dMaxGapToFill As Double) As DatasetHandle
        Dim oIn As Layer = apInDataset.ActiveLayer
        Dim iElev As Integer = oIn.GetLayerDefn().GetFieldIndex(sElevationField)
        If iElev < 0 Then Return Nothing
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oIn.GetGeomType(), oIn.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(apInDataset)
        Dim b3D As Boolean = LinePartTools.HasZ(oIn.GetGeomType())

        ' Every line part, its feature and its elevation; chain c has ends 2c (start) and 2c+1.
        Dim chains As New List(Of List(Of LinePartTools.Pt)), owners As New List(Of Feature), levels As New List(Of String)
        oIn.ResetReading()
        Dim f As Feature = oIn.GetNextFeature()
        While f IsNot Nothing
            For Each p As List(Of LinePartTools.Pt) In LinePartTools.Parts(f.GetGeometryRef())
                If p.Count < 2 Then Continue For
                chains.Add(p)
                owners.Add(f)
                levels.Add(f.GetFieldAsString(iElev))
            Next
            f = oIn.GetNextFeature()
        End While

        ' Candidate gaps between open ends of one elevation, found by a sweep along X.
        Dim ends As New List(Of Integer)
        For c As Integer = 0 To chains.Count - 1
            If Not LinePartTools.IsClosed(chains(c)) Then ends.Add(2 * c) : ends.Add(2 * c + 1)
        Next
        Dim EndPt As Func(Of Integer, LinePartTools.Pt) = Function(e) If(e Mod 2 = 0, chains(e \ 2)(0), chains(e \ 2)(chains(e \ 2).Count - 1))
        ends.Sort(Function(a, b) EndPt(a).X.CompareTo(EndPt(b).X))
        Dim gaps As New List(Of Tuple(Of Double, Integer, Integer))
        For i As Integer = 0 To ends.Count - 1
            Dim pi As LinePartTools.Pt = EndPt(ends(i))
            For j As Integer = i + 1 To ends.Count - 1
                Dim pj As LinePartTools.Pt = EndPt(ends(j))
                If pj.X - pi.X > dMaxGapToFill Then Exit For
                If levels(ends(i) \ 2) <> levels(ends(j) \ 2) Then Continue For
                Dim d As Double = LinePartTools.Distance(pi, pj)
                If d <= dMaxGapToFill Then gaps.Add(Tuple.Create(d, Math.Min(ends(i), ends(j)), Math.Max(ends(i), ends(j))))
            Next
        Next
        gaps.Sort()
        Dim link(2 * chains.Count - 1) As Integer
        For e As Integer = 0 To link.Length - 1
            link(e) = -1
        Next
        For Each g As Tuple(Of Double, Integer, Integer) In gaps
            If link(g.Item2) < 0 AndAlso link(g.Item3) < 0 Then
                link(g.Item2) = g.Item3
                link(g.Item3) = g.Item2
            End If
        Next

        ' Walk the joined chains: open ones from an end without a gap, then the closed rings.
        Dim used(chains.Count - 1) As Boolean
        Dim joined As New List(Of Tuple(Of Integer, List(Of LinePartTools.Pt)))
        For pass As Integer = 0 To 1
            For e As Integer = 0 To link.Length - 1
                If used(e \ 2) OrElse (pass = 0 AndAlso (link(e) >= 0 OrElse LinePartTools.IsClosed(chains(e \ 2)))) Then Continue For
                Dim oLine As New List(Of LinePartTools.Pt)
                Dim iFirst As Integer = e \ 2
                Dim cur As Integer = e
                While cur >= 0 AndAlso Not used(cur \ 2)
                    used(cur \ 2) = True
                    iFirst = Math.Min(iFirst, cur \ 2)
                    Dim p As New List(Of LinePartTools.Pt)(chains(cur \ 2))
                    If cur Mod 2 = 1 Then p.Reverse()
                    For Each v As LinePartTools.Pt In p
                        LinePartTools.AddDistinct(oLine, v)
                    Next
                    cur = link(cur Xor 1)
                End While
                If pass = 1 AndAlso Not LinePartTools.IsClosed(oLine) Then oLine.Add(oLine(0))
                joined.Add(Tuple.Create(iFirst, oLine))
            Next
        Next
        joined.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))
        For Each j As Tuple(Of Integer, List(Of LinePartTools.Pt)) In joined
            FeatureGenerator.WriteGeneratedFeature(hOut, LinePartTools.MakeLine(j.Item2, b3D), owners(j.Item1))
        Next
        For Each o As Feature In owners.Distinct()
            o.Dispose()
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Splits each line where the reference lines cross or touch it (both ends of a stretch they
    ''' share). The pieces carry the line's fields by dictColMapRecs (see SplitRuleByLength).
    ''' </summary>
    Public Function SplitPolylinesWithLines(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                            ByVal sOutFName As String,
                                            ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Dim oRefs As New ReferenceParts(apRefDataset, LinePartTools.Transformation(apRefDataset.ActiveLayer.GetSpatialRef(), apInDataset.ActiveLayer.GetSpatialRef()), False)
        Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs,
                                Function(f, iPart, p) oRefs.Crossings(p, f.GetFID(), iPart))
    End Function

    ''' <summary>
    ''' Splits each line at the point nearest each reference point (of point or multipoint
    ''' references) that lies within dSearchTol of it, or, for other references (polygons), where
    ''' their outlines cross or touch it. The pieces carry the line's fields by dictColMapRecs (see
    ''' SplitRuleByLength).
    ''' </summary>
    Public Function SplitPolylinesWithFeatures(ByVal apInDataset As DatasetHandle,
                                               ByVal apRefDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal dSearchTol As Double,
                                               ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Dim oRefs As New ReferenceParts(apRefDataset, LinePartTools.Transformation(apRefDataset.ActiveLayer.GetSpatialRef(), apInDataset.ActiveLayer.GetSpatialRef()), False)
        Dim sRefType As String = DatasetKind.GetDatasetType(apRefDataset)
        If sRefType = StringDecoder.Decode(324) OrElse sRefType = StringDecoder.Decode(335) Then
            Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs, Function(f, iPart, p) oRefs.NearestPlaces(p, dSearchTol))
        End If
        Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs, Function(f, iPart, p) oRefs.Crossings(p, f.GetFID(), iPart))
    End Function

    ''' <summary>
    ''' Moves the lines' vertices (sSnapWhat "vertices"), end vertices ("nodes") or vertices and
    ''' edges ("edges": reference vertices within the tolerance of an edge are put into it) to the
    ''' nearest vertex (sSnapToWhat "vertices") or nearest point of an edge ("edges") of the
    ''' reference lines within dSnapTol; see SnapPolylinesCore.
    ''' </summary>
    Public Function SnapPolylinesToLines(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                         ByVal sOutFName As String, ByVal dSnapTol As Double,
                                         ByVal sErrorMsgsFName As String, ByVal sProblemFeatsFName As String,
                                         ByVal sSnapWhat As String, ByVal sSnapToWhat As String,
                                         ByVal bSnapToZ As Boolean, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Return SnapPolylinesCore(apInDataset, apRefDataset, sOutFName, dSnapTol, sErrorMsgsFName, sSnapWhat,
                                 String.Equals(Trim(sSnapToWhat), SnapToEdges, StringComparison.OrdinalIgnoreCase),
                                 bSnapToZ, bKeepSourceSref)
    End Function

    ''' <summary>
    ''' As SnapPolylinesToLines, snapping to the reference points, or to the outlines (edges) of
    ''' polygon references.
    ''' </summary>
    Public Function SnapPolylinesToFeatures(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                            ByVal sOutFName As String, ByVal dSnapTol As Double,
                                            ByVal sErrorMsgsFName As String, ByVal sProblemFeatsFName As String,
                                            ByVal sSnapWhat As String, ByVal bSnapToZ As Boolean,
                                            ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Return SnapPolylinesCore(apInDataset, apRefDataset, sOutFName, dSnapTol, sErrorMsgsFName, sSnapWhat, True,
                                 bSnapToZ, bKeepSourceSref)
    End Function

    ''' <summary>
    ''' Splits every line by sSplitOption (see SplitCrit*): dSplitTol is the number of vertices or
    ''' segments, or the length. The pieces carry the line's fields by dictColMapRecs (see
    ''' SplitRuleByLength). Nothing for an unknown criterion, or a count or length that is not
    ''' positive.
    ''' </summary>
    Public Function SplitPolylines(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sSplitOption As String, ByVal dSplitTol As Double,
                                   ByVal dictColMapRecs As Dictionary(Of String, String)) As DatasetHandle
        Dim sCrit As String = Trim(sSplitOption).ToLowerInvariant()
        If sCrit = SplitCritNodes Then
            Dim oSelf As New ReferenceParts(apInDataset, Nothing, True)
            Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs, Function(f, iPart, p) oSelf.Crossings(p, f.GetFID(), iPart))
        End If
        If dSplitTol <= 0 Then Return Nothing
        Select Case sCrit
            Case SplitCritVertices, SplitCritSegments
                Dim iStep As Integer = Math.Max(1, CInt(Math.Floor(dSplitTol)) - If(sCrit = SplitCritVertices, 1, 0))
                Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs,
                                        Function(f, iPart, p) LinePartTools.VertexPlaces(p, iStep))
            Case SplitCritLengthEq, SplitCritLengthGT
                Return WriteSplitPieces(apInDataset, sOutFName, dictColMapRecs,
                                        Function(f, iPart, p)
                                            Dim dLength As Double = LinePartTools.Length(p)
                                            Dim dStep As Double = dSplitTol
                                            If sCrit = SplitCritLengthGT Then dStep = dLength / Math.Max(1, Math.Floor(dLength / dSplitTol))
                                            Dim places As New List(Of Double)
                                            Dim n As Integer = CInt(Math.Ceiling(dLength / dStep - 0.000000001))
                                            For k As Integer = 1 To n - 1
                                                places.Add(k * dStep)
                                            Next
                                            Return places
                                        End Function)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the lines with MIN_Z and MAX_Z (the lowest and highest vertex Z, rounded to
    ''' iLinearPrecision decimals), AZIMUTH (degrees clockwise from north from the first to the last
    ''' vertex, rounded to iAngularPrecision decimals) and DIRECTION (that azimuth as one of eight
    ''' directions, 0 north .. 7 north-west). A line without Z gets dNodata for MIN_Z and MAX_Z, one
    ''' whose ends meet gets it for AZIMUTH and DIRECTION.
    ''' </summary>
    Public Function PolylineZCharacteristics(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                             ByVal iLinearPrecision As Integer, ByVal iAngularPrecision As Integer,
                                             ByVal dNodata As Double) As DatasetHandle
        Dim hOut As DatasetHandle = FeatureGenerator.InPolygonOutput(apInDataset, sOutFName, apInDataset.ActiveLayer.GetGeomType())
        If hOut Is Nothing Then Return Nothing
        For Each sField As String In {"MIN_Z", "MAX_Z", "AZIMUTH", "DIRECTION"}
            LinePartTools.AddField(hOut, sField, FieldType.OFTReal)
        Next
        WriteCopiedLines(apInDataset, hOut,
                         Sub(g, parts, o, iField)
                             Dim zs As List(Of Double) = parts.SelectMany(Function(p) p).Select(Function(v) v.Z).ToList()
                             Dim bZ As Boolean = g.Is3D() <> 0 AndAlso zs.Count > 0
                             o.SetField(iField, If(bZ, LinePartTools.Round(zs.Min(), iLinearPrecision), dNodata))
                             o.SetField(iField + 1, If(bZ, LinePartTools.Round(zs.Max(), iLinearPrecision), dNodata))
                             Dim dAzimuth As Double = LinePartTools.Azimuth(parts)
                             o.SetField(iField + 2, If(Double.IsNaN(dAzimuth), dNodata, LinePartTools.Round(dAzimuth, iAngularPrecision)))
                             o.SetField(iField + 3, If(Double.IsNaN(dAzimuth), dNodata, Math.Floor((dAzimuth + 22.5) / 45) Mod 8))
                         End Sub)
        Return hOut
    End Function

    ''' <summary>
    ''' Copies the lines with LENGTH, VERTICES, STRAIGHT (the distance from the first to the last
    ''' vertex), SINUOSITY (LENGTH / STRAIGHT, empty for a line whose ends meet) and, with
    ''' bCalculateFract, FRACTAL: Katz's fractal dimension log(n) / (log(n) + log(d / LENGTH)) of the
    ''' n segments and the greatest distance d from the first vertex (1 for a straight line). Values
    ''' are rounded to iPrecision decimals.
    ''' </summary>
    Public Function PolylineCharacteristics(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                            ByVal iPrecision As Integer, ByVal bCalculateFract As Boolean) As DatasetHandle
        Dim hOut As DatasetHandle = FeatureGenerator.InPolygonOutput(apInDataset, sOutFName, apInDataset.ActiveLayer.GetGeomType())
        If hOut Is Nothing Then Return Nothing
        LinePartTools.AddField(hOut, "LENGTH", FieldType.OFTReal)
        LinePartTools.AddField(hOut, "VERTICES", FieldType.OFTInteger)
        LinePartTools.AddField(hOut, "STRAIGHT", FieldType.OFTReal)
        LinePartTools.AddField(hOut, "SINUOSITY", FieldType.OFTReal)
        If bCalculateFract Then LinePartTools.AddField(hOut, "FRACTAL", FieldType.OFTReal)
        WriteCopiedLines(apInDataset, hOut,
                         Sub(g, parts, o, iField)
                             Dim pts As List(Of LinePartTools.Pt) = parts.SelectMany(Function(p) p).ToList()
                             If pts.Count = 0 Then Return
                             Dim dLength As Double = parts.Sum(Function(p) LinePartTools.Length(p))
                             Dim dStraight As Double = LinePartTools.Distance(pts(0), pts(pts.Count - 1))
                             o.SetField(iField, LinePartTools.Round(dLength, iPrecision))
                             o.SetField(iField + 1, pts.Count)
                             o.SetField(iField + 2, LinePartTools.Round(dStraight, iPrecision))
                             If dStraight > 0 Then o.SetField(iField + 3, LinePartTools.Round(dLength / dStraight, iPrecision))
                             If Not bCalculateFract Then Return
                             Dim n As Integer = pts.Count - parts.Count
                             Dim d As Double = pts.Max(Function(v) LinePartTools.Distance(pts(0), v))
                             If d <= 0 OrElse dLength <= 0 Then Return
                             Dim dFractal As Double = 1
                             If n > 1 AndAlso d < dLength Then dFractal = Math.Log(n) / (Math.Log(n) + Math.Log(d / dLength))
                             o.SetField(iField + 4, LinePartTools.Round(dFractal, iPrecision))
                         End Sub)
        Return hOut
    End Function

    ''' <summary>
    ''' Copies the lines, reversing each one whose last vertex lies further toward the position
    ''' sFlipPointLocation names (see FlipStart*) than its first vertex, so that every line starts at
    ''' that end. An unknown position, or ends equally placed, leave the line as it is.
    ''' </summary>
    Public Function FlipPolylinesBasedOnPoint(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sFlipPointLocation As String) As DatasetHandle
        Dim Score As Func(Of LinePartTools.Pt, Double) = Nothing
        Select Case Trim(sFlipPointLocation).ToUpperInvariant()
            Case FlipStartUpperLeft : Score = Function(p) p.Y - p.X
            Case FlipStartLowerLeft : Score = Function(p) -p.X - p.Y
            Case FlipStartUpperRight : Score = Function(p) p.X + p.Y
            Case FlipStartLowerRight : Score = Function(p) p.X - p.Y
            Case FlipStartEast : Score = Function(p) p.X
            Case FlipStartWest : Score = Function(p) -p.X
            Case FlipStartSouth : Score = Function(p) -p.Y
            Case FlipStartNorth : Score = Function(p) p.Y
        End Select
        Dim hOut As DatasetHandle = FeatureGenerator.InPolygonOutput(apInDataset, sOutFName, apInDataset.ActiveLayer.GetGeomType())
        If hOut Is Nothing Then Return Nothing
        Dim b3D As Boolean = LinePartTools.HasZ(apInDataset.ActiveLayer.GetGeomType())
        WriteCopiedLines(apInDataset, hOut,
                         Sub(g, parts, o, iField)
                             If Score Is Nothing OrElse parts.Count = 0 Then Return
                             Dim oLast As List(Of LinePartTools.Pt) = parts(parts.Count - 1)
                             If Score(oLast(oLast.Count - 1)) <= Score(parts(0)(0)) Then Return
                             parts.Reverse()
                             For Each p As List(Of LinePartTools.Pt) In parts
                                 p.Reverse()
                             Next
                             o.SetGeometry(LinePartTools.MakeGeometry(parts, b3D, g.GetGeometryCount() > 0))
                         End Sub)
        Return hOut
    End Function

    ''' <summary>
    ''' Writes every line of apInDataset cut at the places (distances along each part) that Places
    ''' gives for the feature, the part's index and its vertices; each piece is a line with the
    ''' feature's fields, set by dictColMapRecs for its stretch of the feature's length.
    ''' </summary>
    Private Function WriteSplitPieces(ByVal apInDataset As DatasetHandle, ByVal sOutFName As String,
                                      ByVal dictColMapRecs As Dictionary(Of String, String),
                                      ByVal Places As Func(Of Feature, Integer, List(Of LinePartTools.Pt), List(Of Double))) As DatasetHandle
        Dim oIn As Layer = apInDataset.ActiveLayer
        Dim hOut As DatasetHandle = FeatureGenerator.InPolygonOutput(apInDataset, sOutFName, apInDataset.ActiveLayer.GetGeomType())
        If hOut Is Nothing Then Return Nothing
        Dim b3D As Boolean = LinePartTools.HasZ(oIn.GetGeomType())
        Dim oRules As New SplitFieldRules(oIn.GetLayerDefn(), dictColMapRecs)
        oIn.ResetReading()
        Dim f As Feature = oIn.GetNextFeature()
        While f IsNot Nothing
            Dim parts As List(Of List(Of LinePartTools.Pt)) = LinePartTools.Parts(f.GetGeometryRef())
            Dim dTotal As Double = parts.Sum(Function(p) LinePartTools.Length(p))
            Dim dDone As Double = 0
            For iPart As Integer = 0 To parts.Count - 1
                For Each oPiece As List(Of LinePartTools.Pt) In LinePartTools.SplitAt(parts(iPart), Places(f, iPart, parts(iPart)))
                    Dim dLength As Double = LinePartTools.Length(oPiece)
                    Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                        DatasetHandle.CopyAttributes(f, o)
                        oRules.Apply(f, o, dDone, dDone + dLength, dTotal)
                        o.SetGeometry(LinePartTools.MakeLine(oPiece, b3D))
                        hOut.ActiveLayer.CreateFeature(o)
                    End Using
                    dDone += dLength
                Next
            Next
            f.Dispose()
            f = oIn.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' The snap workers: see SnapPolylinesToLines. bToEdges snaps to the nearest point of a
    ''' reference edge (to the nearest vertex when the reference has no edges), else to the nearest
    ''' reference vertex. With bSnapToZ a moved vertex takes the Z of the reference (when it has Z).
    ''' The work and the output are in the source's spatial reference, or the reference's without
    ''' bKeepSourceSref. A feature left with no line of two vertices is not written; its FID goes to
    ''' the log under sErrorMsgsFName.
    ''' </summary>
    Private Function SnapPolylinesCore(ByVal apInDataset As DatasetHandle, ByVal apRefDataset As DatasetHandle,
                                       ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sErrorMsgsFName As String,
                                       ByVal sSnapWhat As String, ByVal bToEdges As Boolean,
                                       ByVal bSnapToZ As Boolean, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim oIn As Layer = apInDataset.ActiveLayer
        Dim oSrcSrs As SpatialReference = oIn.GetSpatialRef()
        Dim oRefSrs As SpatialReference = apRefDataset.ActiveLayer.GetSpatialRef()
        Dim oOutSrs As SpatialReference = If(bKeepSourceSref OrElse oRefSrs Is Nothing, oSrcSrs, oRefSrs)
        Dim oRefs As New ReferenceParts(apRefDataset, LinePartTools.Transformation(oRefSrs, oOutSrs), False)
        Dim ctSrc As CoordinateTransformation = LinePartTools.Transformation(oSrcSrs, oOutSrs)
        Dim bRefZ As Boolean = bSnapToZ AndAlso oRefs.HasZ
        Dim eType As wkbGeometryType = oIn.GetGeomType()
        Dim b3D As Boolean = LinePartTools.HasZ(eType) OrElse bRefZ
        If b3D Then eType = CType(CInt(eType) Or Ogr.wkb25DBit, wkbGeometryType)
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, oOutSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(apInDataset)
        Dim sWhat As String = Trim(sSnapWhat).ToLowerInvariant()
        oIn.ResetReading()
        Dim f As Feature = oIn.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                g = g.Clone()
                If ctSrc IsNot Nothing Then g.Transform(ctSrc)
                Dim parts As New List(Of List(Of LinePartTools.Pt))
                For Each p As List(Of LinePartTools.Pt) In LinePartTools.Parts(g)
                    If sWhat = SnapWhatEdges Then p = oRefs.InsertNearVertices(p, dSnapTol, bRefZ)
                    Dim oSnapped As New List(Of LinePartTools.Pt)
                    For i As Integer = 0 To p.Count - 1
                        Dim v As LinePartTools.Pt = p(i), q As LinePartTools.Pt
                        If (sWhat <> SnapWhatNodes OrElse i = 0 OrElse i = p.Count - 1) AndAlso oRefs.Nearest(v, dSnapTol, bToEdges, q) Then
                            v = New LinePartTools.Pt(q.X, q.Y, If(bRefZ, q.Z, v.Z))
                        End If
                        LinePartTools.AddDistinct(oSnapped, v)
                    Next
                    If oSnapped.Count >= 2 Then parts.Add(oSnapped)
                Next
                If parts.Count = 0 Then
                    GeneralConstants.WriteToLogFile("FID " & f.GetFID() & NativeMethods.GetNewLine(), sErrorMsgsFName, True)
                Else
                    FeatureGenerator.WriteGeneratedFeature(hOut, LinePartTools.MakeGeometry(parts, b3D, g.GetGeometryCount() > 0), f)
                End If
            End If
            f.Dispose()
            f = oIn.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Copies every feature (fields and geometry) into hOut, after which SetValues may set the
    ''' fields from iField on (those hOut has beyond the input's) and replace the geometry; it gets
    ''' the input geometry and its parts' vertices.
    ''' </summary>
    Private Sub WriteCopiedLines(ByVal apInDataset As DatasetHandle, ByVal hOut As DatasetHandle,
                                 ByVal SetValues As Action(Of Geometry, List(Of List(Of LinePartTools.Pt)), Feature, Integer))
        Dim oIn As Layer = apInDataset.ActiveLayer
        Dim iField As Integer = oIn.GetLayerDefn().GetFieldCount()
        oIn.ResetReading()
        Dim f As Feature = oIn.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, o)
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then
                    o.SetGeometry(g)
                    SetValues(g, LinePartTools.Parts(g), o, iField)
                End If
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = oIn.GetNextFeature()
        End While
    End Sub

    ''' <summary>
    ''' The split workers' field rules (see SplitRuleByLength), read from the entry's dictionary of
    ''' field => rule: fields shared by length, and from-to pairs (a field is used in one pair only).
    ''' </summary>
    Private NotInheritable Class SplitFieldRules
        Private ReadOnly _byLength As New List(Of Integer)
        Private ReadOnly _pairs As New List(Of Integer())

        Friend Sub New(ByVal oDefn As FeatureDefn, ByVal dictColMapRecs As Dictionary(Of String, String))
            If dictColMapRecs Is Nothing Then Return
            Dim taken As New HashSet(Of Integer)
            For Each kv As KeyValuePair(Of String, String) In dictColMapRecs
                Dim iField As Integer = oDefn.GetFieldIndex(kv.Key)
                If iField < 0 OrElse taken.Contains(iField) Then Continue For
                Dim sRule As String = If(kv.Value, "").Trim()
                Dim k As Integer = sRule.LastIndexOfAny({"="c, "/"c})
                Dim iPartner As Integer = If(k < 0 OrElse k = sRule.Length - 1, -1, oDefn.GetFieldIndex(sRule.Substring(k + 1).Trim()))
                If iPartner >= 0 AndAlso iPartner <> iField AndAlso Not taken.Contains(iPartner) Then
                    _pairs.Add({iField, iPartner})
                    taken.Add(iField)
                    taken.Add(iPartner)
                ElseIf sRule = SplitRuleByLength Then
                    _byLength.Add(iField)
                    taken.Add(iField)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets the rule fields of a piece that runs from dFrom to dTo along the feature's dTotal.
        ''' The output has the input's fields in the same order.
        ''' </summary>
        Friend Sub Apply(ByVal src As Feature, ByVal dst As Feature, ByVal dFrom As Double, ByVal dTo As Double, ByVal dTotal As Double)
            If dTotal <= 0 Then Return
            For Each i As Integer In _byLength
                If src.IsFieldSetAndNotNull(i) Then SetNumber(dst, i, src.GetFieldAsDouble(i) * (dTo - dFrom) / dTotal)
            Next
            For Each p As Integer() In _pairs
                If Not (src.IsFieldSetAndNotNull(p(0)) AndAlso src.IsFieldSetAndNotNull(p(1))) Then Continue For
                Dim a As Double = src.GetFieldAsDouble(p(0)), b As Double = src.GetFieldAsDouble(p(1))
                SetNumber(dst, p(0), a + (b - a) * dFrom / dTotal)
                SetNumber(dst, p(1), a + (b - a) * dTo / dTotal)
            Next
        End Sub

        Private Shared Sub SetNumber(ByVal o As Feature, ByVal i As Integer, ByVal v As Double)
            Select Case o.GetFieldType(i)
                Case FieldType.OFTInteger : o.SetField(i, CInt(Math.Round(v, MidpointRounding.AwayFromZero)))
                Case FieldType.OFTInteger64 : o.SetField(i, CLng(Math.Round(v, MidpointRounding.AwayFromZero)))
                Case FieldType.OFTReal : o.SetField(i, v)
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' The vertices of a reference layer's features (in the spatial reference ct leads to) and the
    ''' segments of their lines and rings, ordered along X, for the split and snap workers. With
    ''' bSelf the layer is also the one being split, so a segment is not met by itself or its
    ''' neighbours.
    ''' </summary>
    Friend NotInheritable Class ReferenceParts
        Private Structure Seg
            Friend A, B As LinePartTools.Pt
            Friend Fid As Long
            Friend Part, Index, Count As Integer
            Friend Closed As Boolean
        End Structure

        Private ReadOnly _segs As New List(Of Seg)
        Private ReadOnly _segMinX As New List(Of Double)
        Private ReadOnly _points As New List(Of LinePartTools.Pt)
        Private ReadOnly _pointX As New List(Of Double)
        Private _maxWidth As Double
        Private ReadOnly _self As Boolean
        Friend ReadOnly HasZ As Boolean

        Friend Sub New(ByVal h As DatasetHandle, ByVal ct As CoordinateTransformation, ByVal bSelf As Boolean)
            _self = bSelf
            HasZ = LinePartTools.HasZ(h.ActiveLayer.GetGeomType())
            h.ActiveLayer.ResetReading()
            Dim f As Feature = h.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                    If ct IsNot Nothing Then
                        g = g.Clone()
                        g.Transform(ct)
                    End If
                    Dim parts As List(Of List(Of LinePartTools.Pt)) = LinePartTools.Parts(g)
                    For iPart As Integer = 0 To parts.Count - 1
                        Dim p As List(Of LinePartTools.Pt) = parts(iPart)
                        _points.AddRange(p)
                        For i As Integer = 1 To p.Count - 1
                            _segs.Add(New Seg With {.A = p(i - 1), .B = p(i), .Fid = f.GetFID(), .Part = iPart, .Index = i - 1,
                                                    .Count = p.Count - 1, .Closed = LinePartTools.IsClosed(p)})
                            _maxWidth = Math.Max(_maxWidth, Math.Abs(p(i).X - p(i - 1).X))
                        Next
                    Next
                End If
                f.Dispose()
                f = h.ActiveLayer.GetNextFeature()
            End While
            _segs.Sort(Function(a, b) Math.Min(a.A.X, a.B.X).CompareTo(Math.Min(b.A.X, b.B.X)))
            _segMinX.AddRange(_segs.Select(Function(s) Math.Min(s.A.X, s.B.X)))
            _points.Sort(Function(a, b) a.X.CompareTo(b.X))
            _pointX.AddRange(_points.Select(Function(p) p.X))
        End Sub

        ''' <summary>The segments whose box meets the given box.</summary>
        Private Iterator Function SegsNear(ByVal dMinX As Double, ByVal dMaxX As Double, ByVal dMinY As Double, ByVal dMaxY As Double) As IEnumerable(Of Seg)
            For i As Integer = FirstAtLeast(_segMinX, dMinX - _maxWidth) To _segs.Count - 1
                If _segMinX(i) > dMaxX Then Exit For
                Dim s As Seg = _segs(i)
                If Math.Max(s.A.X, s.B.X) >= dMinX AndAlso Math.Max(s.A.Y, s.B.Y) >= dMinY AndAlso Math.Min(s.A.Y, s.B.Y) <= dMaxY Then Yield s
            Next
        End Function

        ''' <summary>The vertices in the given box.</summary>
        Private Iterator Function PointsNear(ByVal dMinX As Double, ByVal dMaxX As Double, ByVal dMinY As Double, ByVal dMaxY As Double) As IEnumerable(Of LinePartTools.Pt)
            For i As Integer = FirstAtLeast(_pointX, dMinX) To _points.Count - 1
                If _pointX(i) > dMaxX Then Exit For
                If _points(i).Y >= dMinY AndAlso _points(i).Y <= dMaxY Then Yield _points(i)
            Next
        End Function

        Private Shared Function FirstAtLeast(ByVal keys As List(Of Double), ByVal d As Double) As Integer
            Dim lo As Integer = 0, hi As Integer = keys.Count
            While lo < hi
                Dim m As Integer = (lo + hi) \ 2
                If keys(m) < d Then lo = m + 1 Else hi = m
            End While
            Return lo
        End Function

        ''' <summary>
        ''' The places along part p (part iPart of feature iFid) where reference segments cross or
        ''' touch it, both ends of a shared stretch included.
        ''' </summary>
        Friend Function Crossings(ByVal p As List(Of LinePartTools.Pt), ByVal iFid As Long, ByVal iPart As Integer) As List(Of Double)
            Dim places As New List(Of Double)
            Dim dDone As Double = 0
            Dim bClosed As Boolean = LinePartTools.IsClosed(p)
            For i As Integer = 1 To p.Count - 1
                Dim a As LinePartTools.Pt = p(i - 1), b As LinePartTools.Pt = p(i)
                Dim dLength As Double = LinePartTools.Distance(a, b)
                If dLength = 0 Then Continue For
                For Each s As Seg In SegsNear(Math.Min(a.X, b.X), Math.Max(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.Y, b.Y))
                    If _self AndAlso s.Fid = iFid AndAlso s.Part = iPart Then
                        Dim k As Integer = Math.Abs(s.Index - (i - 1))
                        If k <= 1 OrElse (bClosed AndAlso k = s.Count - 1) Then Continue For
                    End If
                    For Each t As Double In LinePartTools.SegmentHits(a, b, s.A, s.B)
                        places.Add(dDone + t * dLength)
                    Next
                Next
                dDone += dLength
            Next
            Return places
        End Function

        ''' <summary>
        ''' For each reference vertex within dTol of part p, the place along p nearest to it.
        ''' </summary>
        Friend Function NearestPlaces(ByVal p As List(Of LinePartTools.Pt), ByVal dTol As Double) As List(Of Double)
            Dim places As New List(Of Double)
            If p.Count < 2 Then Return places
            For Each q As LinePartTools.Pt In PointsNear(p.Min(Function(v) v.X) - dTol, p.Max(Function(v) v.X) + dTol,
                                                         p.Min(Function(v) v.Y) - dTol, p.Max(Function(v) v.Y) + dTol)
                Dim dBest As Double = Double.MaxValue, dPlace As Double = 0, dDone As Double = 0
                For i As Integer = 1 To p.Count - 1
                    Dim t As Double
                    Dim d As Double = LinePartTools.Distance(q, LinePartTools.Foot(p(i - 1), p(i), q, t))
                    If d < dBest Then
                        dBest = d
                        dPlace = dDone + t * LinePartTools.Distance(p(i - 1), p(i))
                    End If
                    dDone += LinePartTools.Distance(p(i - 1), p(i))
                Next
                If dBest <= dTol Then places.Add(dPlace)
            Next
            Return places
        End Function

        ''' <summary>
        ''' The nearest reference vertex within dTol of v, or with bToEdges (when there are segments)
        ''' the nearest point of a segment, its Z interpolated. False when there is none.
        ''' </summary>
        Friend Function Nearest(ByVal v As LinePartTools.Pt, ByVal dTol As Double, ByVal bToEdges As Boolean, ByRef q As LinePartTools.Pt) As Boolean
            Dim dBest As Double = Double.MaxValue
            If bToEdges AndAlso _segs.Count > 0 Then
                For Each s As Seg In SegsNear(v.X - dTol, v.X + dTol, v.Y - dTol, v.Y + dTol)
                    Dim t As Double
                    Dim oFoot As LinePartTools.Pt = LinePartTools.Foot(s.A, s.B, v, t)
                    Dim d As Double = LinePartTools.Distance(v, oFoot)
                    If d < dBest Then dBest = d : q = oFoot
                Next
            Else
                For Each p As LinePartTools.Pt In PointsNear(v.X - dTol, v.X + dTol, v.Y - dTol, v.Y + dTol)
                    Dim d As Double = LinePartTools.Distance(v, p)
                    If d < dBest Then dBest = d : q = p
                Next
            End If
            Return dBest <= dTol
        End Function

        ''' <summary>
        ''' Part p with every reference vertex that lies within dTol inside a segment (and further
        ''' than dTol from its ends) put into it, in order; the new vertex takes the reference's Z
        ''' with bRefZ, else the segment's.
        ''' </summary>
        Friend Function InsertNearVertices(ByVal p As List(Of LinePartTools.Pt), ByVal dTol As Double, ByVal bRefZ As Boolean) As List(Of LinePartTools.Pt)
            If p.Count = 0 Then Return p
            Dim oOut As New List(Of LinePartTools.Pt) From {p(0)}
            For i As Integer = 1 To p.Count - 1
                Dim a As LinePartTools.Pt = p(i - 1), b As LinePartTools.Pt = p(i)
                Dim oNew As New List(Of Tuple(Of Double, LinePartTools.Pt))
                For Each q As LinePartTools.Pt In PointsNear(Math.Min(a.X, b.X) - dTol, Math.Max(a.X, b.X) + dTol, Math.Min(a.Y, b.Y) - dTol, Math.Max(a.Y, b.Y) + dTol)
                    Dim t As Double
                    Dim oFoot As LinePartTools.Pt = LinePartTools.Foot(a, b, q, t)
                    If t <= 0 OrElse t >= 1 OrElse LinePartTools.Distance(q, oFoot) > dTol Then Continue For
                    If LinePartTools.Distance(q, a) <= dTol OrElse LinePartTools.Distance(q, b) <= dTol Then Continue For
                    oNew.Add(Tuple.Create(t, New LinePartTools.Pt(q.X, q.Y, If(bRefZ, q.Z, oFoot.Z))))
                Next
                For Each n As Tuple(Of Double, LinePartTools.Pt) In oNew.OrderBy(Function(x) x.Item1)
                    LinePartTools.AddDistinct(oOut, n.Item2)
                Next
                oOut.Add(b)
            Next
            Return oOut
        End Function
    End Class

    ''' <summary>
    ''' Vertex lists of line parts and the plane geometry the workers of this file share.
    ''' </summary>
    Friend NotInheritable Class LinePartTools
        Friend Structure Pt
            Friend X, Y, Z As Double
            Friend Sub New(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
                X = dX : Y = dY : Z = dZ
            End Sub
        End Structure

        ''' <summary>The vertices of every part (line, ring, point) of g; none for Nothing or empty.</summary>
        Friend Shared Function Parts(ByVal g As Geometry) As List(Of List(Of Pt))
            Dim oParts As New List(Of List(Of Pt))
            If g Is Nothing OrElse g.IsEmpty() Then Return oParts
            If g.GetGeometryCount() > 0 Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    oParts.AddRange(Parts(g.GetGeometryRef(i)))
                Next
            ElseIf g.GetPointCount() > 0 Then
                Dim p As New List(Of Pt)
                For i As Integer = 0 To g.GetPointCount() - 1
                    p.Add(New Pt(g.GetX(i), g.GetY(i), g.GetZ(i)))
                Next
                oParts.Add(p)
            End If
            Return oParts
        End Function

        Friend Shared Function MakeLine(ByVal p As List(Of Pt), ByVal b3D As Boolean) As Geometry
            Dim g As New Geometry(If(b3D, wkbGeometryType.wkbLineString25D, wkbGeometryType.wkbLineString))
            For Each v As Pt In p
                If b3D Then g.AddPoint(v.X, v.Y, v.Z) Else g.AddPoint_2D(v.X, v.Y)
            Next
            Return g
        End Function

        ''' <summary>A line of the one part, or (bMulti or several parts) a multi-line.</summary>
        Friend Shared Function MakeGeometry(ByVal parts As List(Of List(Of Pt)), ByVal b3D As Boolean, ByVal bMulti As Boolean) As Geometry
            If parts.Count = 1 AndAlso Not bMulti Then Return MakeLine(parts(0), b3D)
            Dim g As New Geometry(If(b3D, wkbGeometryType.wkbMultiLineString25D, wkbGeometryType.wkbMultiLineString))
            For Each p As List(Of Pt) In parts
                g.AddGeometryDirectly(MakeLine(p, b3D))
            Next
            Return g
        End Function

        Friend Shared Function IsClosed(ByVal p As List(Of Pt)) As Boolean
            Return p.Count > 2 AndAlso p(0).X = p(p.Count - 1).X AndAlso p(0).Y = p(p.Count - 1).Y
        End Function

        ''' <summary>Adds v unless it has the same X and Y as the last vertex.</summary>
        Friend Shared Sub AddDistinct(ByVal p As List(Of Pt), ByVal v As Pt)
            If p.Count = 0 OrElse p(p.Count - 1).X <> v.X OrElse p(p.Count - 1).Y <> v.Y Then p.Add(v)
        End Sub

        Friend Shared Function Distance(ByVal a As Pt, ByVal b As Pt) As Double
            Return Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y))
        End Function

        Friend Shared Function Length(ByVal p As List(Of Pt)) As Double
            Dim d As Double = 0
            For i As Integer = 1 To p.Count - 1
                d += Distance(p(i - 1), p(i))
            Next
            Return d
        End Function

        ''' <summary>The point of segment ab nearest q (fraction t along it), Z interpolated.</summary>
        Friend Shared Function Foot(ByVal a As Pt, ByVal b As Pt, ByVal q As Pt, ByRef t As Double) As Pt
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim d2 As Double = dx * dx + dy * dy
            t = If(d2 = 0, 0, Math.Max(0, Math.Min(1, ((q.X - a.X) * dx + (q.Y - a.Y) * dy) / d2)))
            Return New Pt(a.X + t * dx, a.Y + t * dy, a.Z + t * (b.Z - a.Z))
        End Function

        ''' <summary>
        ''' The fractions along ab where cd crosses or touches it; for collinear overlapping
        ''' segments, both ends of the overlap.
        ''' </summary>
        Friend Shared Function SegmentHits(ByVal a As Pt, ByVal b As Pt, ByVal c As Pt, ByVal d As Pt) As List(Of Double)
            Const e As Double = 0.000000001
            Dim hits As New List(Of Double)
            Dim rx As Double = b.X - a.X, ry As Double = b.Y - a.Y, sx As Double = d.X - c.X, sy As Double = d.Y - c.Y
            Dim qx As Double = c.X - a.X, qy As Double = c.Y - a.Y
            Dim rLen As Double = Math.Sqrt(rx * rx + ry * ry), sLen As Double = Math.Sqrt(sx * sx + sy * sy)
            Dim denom As Double = rx * sy - ry * sx
            If Math.Abs(denom) > e * rLen * sLen Then
                Dim t As Double = (qx * sy - qy * sx) / denom
                Dim u As Double = (qx * ry - qy * rx) / denom
                If t >= -e AndAlso t <= 1 + e AndAlso u >= -e AndAlso u <= 1 + e Then hits.Add(Math.Max(0, Math.Min(1, t)))
            ElseIf Math.Abs(qx * ry - qy * rx) <= e * rLen * Math.Max(1, rLen) Then
                Dim r2 As Double = rLen * rLen
                Dim t0 As Double = (qx * rx + qy * ry) / r2, t1 As Double = ((d.X - a.X) * rx + (d.Y - a.Y) * ry) / r2
                Dim lo As Double = Math.Max(0, Math.Min(t0, t1)), hi As Double = Math.Min(1, Math.Max(t0, t1))
                If lo <= hi + e Then hits.Add(lo) : hits.Add(Math.Max(lo, hi))
            End If
            Return hits
        End Function

        ''' <summary>
        ''' The pieces of p cut at the given distances along it (those inside it); new ends are
        ''' interpolated, Z too.
        ''' </summary>
        Friend Shared Function SplitAt(ByVal p As List(Of Pt), ByVal places As List(Of Double)) As List(Of List(Of Pt))
            Dim pieces As New List(Of List(Of Pt))
            If p.Count < 2 Then Return pieces
            Dim cum(p.Count - 1) As Double
            For i As Integer = 1 To p.Count - 1
                cum(i) = cum(i - 1) + Distance(p(i - 1), p(i))
            Next
            Dim dEps As Double = 0.000000001 * Math.Max(1, cum(p.Count - 1))
            Dim cuts As List(Of Double) = places.Where(Function(c) c > dEps AndAlso c < cum(p.Count - 1) - dEps).OrderBy(Function(c) c).ToList()
            Dim cur As New List(Of Pt) From {p(0)}
            Dim k As Integer = 0
            For i As Integer = 1 To p.Count - 1
                While k < cuts.Count AndAlso cuts(k) <= cum(i) + dEps
                    Dim v As Pt = p(i)
                    If cuts(k) < cum(i) - dEps Then
                        Dim t As Double = (cuts(k) - cum(i - 1)) / (cum(i) - cum(i - 1))
                        v = New Pt(p(i - 1).X + t * (p(i).X - p(i - 1).X), p(i - 1).Y + t * (p(i).Y - p(i - 1).Y), p(i - 1).Z + t * (p(i).Z - p(i - 1).Z))
                    End If
                    AddDistinct(cur, v)
                    If cur.Count >= 2 Then
                        pieces.Add(cur)
                        cur = New List(Of Pt) From {v}
                    End If
                    k += 1
                End While
                AddDistinct(cur, p(i))
            Next
            If cur.Count >= 2 Then pieces.Add(cur)
            Return pieces
        End Function

        ''' <summary>The distances along p of every iStep-th vertex.</summary>
        Friend Shared Function VertexPlaces(ByVal p As List(Of Pt), ByVal iStep As Integer) As List(Of Double)
            Dim places As New List(Of Double)
            Dim d As Double = 0
            For i As Integer = 1 To p.Count - 2
                d += Distance(p(i - 1), p(i))
                If i Mod iStep = 0 Then places.Add(d)
            Next
            Return places
        End Function

        ''' <summary>
        ''' Degrees clockwise from north from the first vertex to the last; NaN when they coincide.
        ''' </summary>
        Friend Shared Function Azimuth(ByVal parts As List(Of List(Of Pt))) As Double
            If parts.Count = 0 Then Return Double.NaN
            Dim a As Pt = parts(0)(0), b As Pt = parts(parts.Count - 1)(parts(parts.Count - 1).Count - 1)
            If a.X = b.X AndAlso a.Y = b.Y Then Return Double.NaN
            Dim dAz As Double = Math.Atan2(b.X - a.X, b.Y - a.Y) * 180 / Math.PI
            Return If(dAz < 0, dAz + 360, dAz)
        End Function

        ''' <summary>v rounded to iDigits decimals (0 to 15).</summary>
        Friend Shared Function Round(ByVal v As Double, ByVal iDigits As Integer) As Double
            Return Math.Round(v, Math.Max(0, Math.Min(15, iDigits)), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>True for geometry types with Z (25D flag or ISO 1000/3000 codes).</summary>
        Friend Shared Function HasZ(ByVal eType As wkbGeometryType) As Boolean
            Dim i As Integer = CInt(eType)
            Return i < 0 OrElse (i Mod 10000) \ 1000 = 1 OrElse (i Mod 10000) \ 1000 = 3
        End Function

        ''' <summary>A transformation from a to b, or Nothing when either is missing or they are the same.</summary>
        Friend Shared Function Transformation(ByVal a As SpatialReference, ByVal b As SpatialReference) As CoordinateTransformation
            If a Is Nothing OrElse b Is Nothing OrElse a.IsSame(b) <> 0 Then Return Nothing
            Return New CoordinateTransformation(a, b)
        End Function

        ''' <summary>Adds a field to the output and returns its index.</summary>
        Friend Shared Function AddField(ByVal h As DatasetHandle, ByVal sName As String, ByVal eType As FieldType) As Integer
            h.ActiveLayer.CreateField(New FieldDefn(sName, eType), 1)
            Return h.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
        End Function
    End Class

End Module
End Namespace
