Option Strict On

Imports OSGeo.OGR

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.13.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ''' <summary>
    ''' Writes every feature with its fields, reversing the lines matched by sSQLExpression: an OGR
    ''' attribute filter, the condition the wizard shows after "SELECT * FROM layer WHERE". An
    ''' expression OGR refuses is logged under sAlias (the step's name) with sCategory, and
    ''' nothing is written.
    ''' </summary>
    Public Function SelectAndFlip(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal sSQLExpression As String, ByVal sAlias As String, ByVal sCategory As String) As DatasetHandle
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim oFlip As HashSet(Of Long)
        Try
            oFlip = StateCopyModule.FilteredFids(oLayer, sSQLExpression)
        Catch ex As ApplicationException
            GeneralConstants.WriteToLogFile(sCategory & " " & ex.Message, sAlias, False)
            Return Nothing
        End Try

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oLayer.GetGeomType(), oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDataset)
        oLayer.ResetReading()
        Dim g As Feature = oLayer.GetNextFeature()
        While g IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                Dim oGeom As Geometry = g.GetGeometryRef()
                If oGeom IsNot Nothing AndAlso oFlip.Contains(g.GetFID()) Then
                    o.SetGeometryDirectly(PolylineNodeTools.Reversed(oGeom))
                Else
                    o.SetGeometry(oGeom)
                End If
                DatasetHandle.CopyAttributes(g, o)
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            g.Dispose()
            g = oLayer.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' Cleans the dangles of a line network. Line ends closer than dFuzzy become one node (at the
    ''' place of the first), and the lines are cut where they cross. A dangling stretch (from a
    ''' free end through pseudo nodes to a junction) no longer than dDanglingTol is removed:
    ''' overshoots and short spurs. Then, unless bRemoveOnly (the entry passes False), each free end
    ''' within dDanglingTol of another line (one not touching it) is extended to it: to the nearest
    ''' point of that line, which gets the point as a new vertex, or with bNearest to that line's
    ''' nearest vertex when it lies within the tolerance, leaving the line as it is. Each feature is
    ''' written with its fields and its remaining stretches joined again.
    ''' </summary>
    Public Function CleanDangles(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                 ByVal dDanglingTol As Double, ByVal bNearest As Boolean, ByVal bRemoveOnly As Boolean,
                                 ByVal dFuzzy As Double) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oParts As List(Of PolylineNodeTools.LinePart) = PolylineNodeTools.ReadParts(pInDataset, oFeatures)
        If dFuzzy > 0 Then
            Dim oFuzzy As New PolylineNodeTools.NodeIndex(dFuzzy)
            For Each p As PolylineNodeTools.LinePart In oParts
                For Each i As Integer In {0, p.Coords.Count - 1}
                    Dim q As Double() = oFuzzy.Places(oFuzzy.NodeOf(p.Coords(i)))
                    p.Coords(i) = {q(0), q(1), p.Coords(i)(2)}
                Next
            Next
        End If
        Dim oPieces As List(Of PolylineNodeTools.LinePart) = PolylineNodeTools.SplitAtCrossings(oParts)
        Dim oIndex As New PolylineNodeTools.NodeIndex(dFuzzy)
        Dim oEnds As List(Of Integer()) = oPieces.Select(Function(p) New Integer() {oIndex.NodeOf(p.Coords(0)), oIndex.NodeOf(p.Coords(p.Coords.Count - 1))}).ToList()
        Dim oAtNode As List(Of List(Of Integer)) = PolylineNodeTools.PiecesAtNodes(oEnds, oIndex.Places.Count, Nothing)
        Dim bKeep As Boolean() = Enumerable.Repeat(True, oPieces.Count).ToArray()

        ' Dangling stretches: from a free end through pseudo nodes, removed when they reach a junction
        ' within the tolerance.
        For i As Integer = 0 To oPieces.Count - 1
            For Each iFree As Integer In oEnds(i)
                If oAtNode(iFree).Count <> 1 Then Continue For
                Dim oChain As New List(Of Integer)
                Dim dLength As Double = 0
                Dim iCur As Integer = i, iIn As Integer = iFree
                Do
                    oChain.Add(iCur)
                    dLength += PolylineNodeTools.Length(oPieces(iCur).Coords)
                    Dim iOut As Integer = If(oEnds(iCur)(0) = iIn, oEnds(iCur)(1), oEnds(iCur)(0))
                    If dLength > dDanglingTol Then Exit Do
                    If oAtNode(iOut).Count >= 3 Then
                        oChain.ForEach(Sub(k) bKeep(k) = False)
                        Exit Do
                    End If
                    If oAtNode(iOut).Count <> 2 Then Exit Do
                    Dim iNext As Integer = If(oAtNode(iOut)(0) = iCur, oAtNode(iOut)(1), oAtNode(iOut)(0))
                    If oChain.Contains(iNext) Then Exit Do
                    iCur = iNext
                    iIn = iOut
                Loop
            Next
        Next

        ' Undershoots: free ends of what is kept, extended to the nearest line within the tolerance.
        If Not bRemoveOnly Then
            oAtNode = PolylineNodeTools.PiecesAtNodes(oEnds, oIndex.Places.Count, bKeep)
            For i As Integer = 0 To oPieces.Count - 1
                If Not bKeep(i) Then Continue For
                For iEnd As Integer = 0 To 1
                    If oAtNode(oEnds(i)(iEnd)).Count <> 1 Then Continue For
                    Dim oCoords As List(Of Double()) = oPieces(i).Coords
                    Dim p As Double() = If(iEnd = 0, oCoords(0), oCoords(oCoords.Count - 1))
                    Dim iTarget As Integer = -1, iSegment As Integer = -1
                    Dim dBest As Double = dDanglingTol
                    Dim oFoot As Double() = Nothing
                    For j As Integer = 0 To oPieces.Count - 1
                        If j = i OrElse Not bKeep(j) OrElse oEnds(j).Intersect(oEnds(i)).Any() Then Continue For
                        Dim c As List(Of Double()) = oPieces(j).Coords
                        For s As Integer = 0 To c.Count - 2
                            Dim q As Double() = PolylineNodeTools.Lerp(c(s), c(s + 1), PolylineNodeTools.Fraction(c(s), c(s + 1), p))
                            Dim d As Double = PolylineNodeTools.Distance(p, q)
                            If d <= dBest Then
                                dBest = d
                                iTarget = j
                                iSegment = s
                                oFoot = q
                            End If
                        Next
                    Next
                    If iTarget < 0 OrElse dBest <= PolylineNodeTools.Eps Then Continue For
                    Dim oTo As List(Of Double()) = oPieces(iTarget).Coords
                    Dim oVertex As Double() = oTo.OrderBy(Function(v) PolylineNodeTools.Distance(p, v)).First()
                    If bNearest AndAlso PolylineNodeTools.Distance(p, oVertex) <= dDanglingTol Then
                        oFoot = oVertex
                    ElseIf PolylineNodeTools.Distance(oFoot, oTo(iSegment)) > PolylineNodeTools.Eps AndAlso
                           PolylineNodeTools.Distance(oFoot, oTo(iSegment + 1)) > PolylineNodeTools.Eps Then
                        oTo.Insert(iSegment + 1, oFoot)
                    End If
                    If iEnd = 0 Then oCoords.Insert(0, oFoot) Else oCoords.Add(oFoot)
                Next
            Next
        End If

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pInDataset.ActiveLayer.GetGeomType(), pInDataset.ActiveLayer.GetSpatialRef())
        If hOut IsNot Nothing Then
            hOut.CopyFields(pInDataset)
            ' Kept pieces that follow each other on one part are joined again.
            Dim oLines As New List(Of List(Of Double()))
            For i As Integer = 0 To oPieces.Count - 1
                Dim p As PolylineNodeTools.LinePart = oPieces(i)
                If bKeep(i) Then
                    If i > 0 AndAlso bKeep(i - 1) AndAlso oPieces(i - 1).Feature = p.Feature AndAlso oPieces(i - 1).Part = p.Part Then
                        oLines(oLines.Count - 1).AddRange(p.Coords.Skip(1))
                    Else
                        oLines.Add(New List(Of Double())(p.Coords))
                    End If
                End If
                If i = oPieces.Count - 1 OrElse oPieces(i + 1).Feature <> p.Feature Then
                    PolylineNodeTools.WriteLines(hOut, oFeatures(p.Feature), oLines, p.Is3D)
                    oLines.Clear()
                End If
            Next
        End If
        oFeatures.ForEach(Sub(f) f.Dispose())
        Return hOut
    End Function

    ''' <summary>
    ''' Merges lines that meet end to end at a pseudo node (where exactly two line ends meet) when
    ''' the dissolve fields have equal values (with no dissolve field, at every pseudo node). A
    ''' merged line runs the way the line read first among its lines runs, and starts from the
    ''' values of its first line; each field with an update rule (the wizard's rule, then
    ''' optionally 7802 and a second field, not needed here) gets that statistic of the merged
    ''' lines' values as the buffer tools read it (StateCopyModule.BufferStatisticName: mean, sum,
    ''' count, first, last); any other rule keeps the first line's value. Multipart lines and lines
    ''' closing on themselves are written as they are.
    ''' </summary>
    Public Function CleanPseudoNodes(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal lstDissolveFields As List(Of String),
                                     ByVal dictUpdateRules As Dictionary(Of String, String)) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oParts As List(Of PolylineNodeTools.LinePart) = PolylineNodeTools.ReadParts(pInDataset, oFeatures)
        Dim oIndex As New PolylineNodeTools.NodeIndex(0)
        Dim oEnds As List(Of Integer()) = oParts.Select(Function(p) New Integer() {oIndex.NodeOf(p.Coords(0)), oIndex.NodeOf(p.Coords(p.Coords.Count - 1))}).ToList()
        Dim oAtNode As List(Of List(Of Integer)) = PolylineNodeTools.PiecesAtNodes(oEnds, oIndex.Places.Count, Nothing)
        Dim iPartOf As Integer() = Enumerable.Repeat(-1, oFeatures.Count).ToArray()
        For k As Integer = 0 To oParts.Count - 1
            iPartOf(oParts(k).Feature) = If(oParts(k).Part = 0, k, -2)
        Next
        Dim sameValues As Func(Of Feature, Feature, Boolean) =
            Function(a, b) lstDissolveFields.All(Function(s) a.GetFieldAsString(s) = b.GetFieldAsString(s))

        ' Groups of lines joined at pseudo nodes (union-find on the parts).
        Dim iRoot As Integer() = Enumerable.Range(0, oParts.Count).ToArray()
        Dim findRoot As Func(Of Integer, Integer) = Function(k)
                                                       While iRoot(k) <> k
                                                           k = iRoot(k)
                                                       End While
                                                       Return k
                                                   End Function
        Dim oJoins As New HashSet(Of Integer)
        For n As Integer = 0 To oAtNode.Count - 1
            If oAtNode(n).Count <> 2 Then Continue For
            Dim a As Integer = oAtNode(n)(0), b As Integer = oAtNode(n)(1)
            If a = b OrElse iPartOf(oParts(a).Feature) <> a OrElse iPartOf(oParts(b).Feature) <> b Then Continue For
            If Not sameValues(oFeatures(oParts(a).Feature), oFeatures(oParts(b).Feature)) Then Continue For
            iRoot(findRoot(a)) = findRoot(b)
            oJoins.Add(n)
        Next
        Dim oGroups As New Dictionary(Of Integer, List(Of Integer))
        For k As Integer = 0 To oParts.Count - 1
            If Not oGroups.ContainsKey(findRoot(k)) Then oGroups(findRoot(k)) = New List(Of Integer)
            oGroups(findRoot(k)).Add(k)
        Next

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, pInDataset.ActiveLayer.GetGeomType(), pInDataset.ActiveLayer.GetSpatialRef())
        If hOut IsNot Nothing Then
            hOut.CopyFields(pInDataset)
            For iFeature As Integer = 0 To oFeatures.Count - 1
                Dim k As Integer = iPartOf(iFeature)
                Dim oMembers As List(Of Integer) = If(k >= 0, oGroups(findRoot(k)), Nothing)
                If oMembers Is Nothing OrElse oMembers.Count = 1 Then
                    FeatureGenerator.WriteGeneratedFeature(hOut, oFeatures(iFeature).GetGeometryRef(), oFeatures(iFeature))
                    Continue For
                End If
                If oMembers(0) <> k Then Continue For

                ' Walk the chain from a member end that joins nothing (on a ring: the first member's start).
                Dim iCur As Integer = oMembers(0), iIn As Integer = oEnds(oMembers(0))(0)
                For Each m As Integer In oMembers
                    Dim iFree As Integer = Array.FindIndex(oEnds(m), Function(e) Not oJoins.Contains(e))
                    If iFree >= 0 Then
                        iCur = m
                        iIn = oEnds(m)(iFree)
                        Exit For
                    End If
                Next
                Dim oChain As New List(Of Integer)
                Dim oCoords As New List(Of Double())
                Dim bFirstReversed As Boolean = False
                Do
                    oChain.Add(iCur)
                    Dim bReversed As Boolean = oEnds(iCur)(0) <> iIn
                    If iCur = oMembers(0) Then bFirstReversed = bReversed
                    Dim c As IEnumerable(Of Double()) = If(bReversed, Enumerable.Reverse(oParts(iCur).Coords), oParts(iCur).Coords)
                    oCoords.AddRange(If(oCoords.Count = 0, c, c.Skip(1)))
                    Dim iOut As Integer = If(bReversed, oEnds(iCur)(0), oEnds(iCur)(1))
                    If Not oJoins.Contains(iOut) Then Exit Do
                    Dim iNext As Integer = If(oAtNode(iOut)(0) = iCur, oAtNode(iOut)(1), oAtNode(iOut)(0))
                    If oChain.Contains(iNext) Then Exit Do
                    iCur = iNext
                    iIn = iOut
                Loop
                If bFirstReversed Then
                    oCoords.Reverse()
                    oChain.Reverse()
                End If
                Dim oMerged As List(Of Feature) = oChain.Select(Function(m) oFeatures(oParts(m).Feature)).ToList()
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    o.SetGeometryDirectly(SmoothBZLine(oCoords, oParts(k).Is3D, False))
                    DatasetHandle.CopyAttributes(oMerged(0), o)
                    For Each oRule As KeyValuePair(Of String, String) In dictUpdateRules
                        Dim sRule As String = StateCopyModule.BufferStatisticName(PolylineNodeTools.RuleName(oRule.Value))
                        Dim iSource As Integer = oMerged(0).GetFieldIndex(oRule.Key)
                        Dim iTarget As Integer = AttributeTransferTool.OutputFieldIndex(o.GetDefnRef(), oRule.Key)
                        If sRule Is Nothing OrElse iTarget < 0 Then Continue For
                        StateCopyModule.SetBufferStatistic(o, iTarget, sRule, oMerged.Where(Function(m) m.IsFieldSetAndNotNull(iSource)).ToList(), iSource)
                    Next
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            Next
        End If
        oFeatures.ForEach(Sub(f) f.Dispose())
        Return hOut
    End Function

    ''' <summary>
    ''' Buffers each line by dBufferDistance, or by the value of sBufferField where that names a
    ''' field; a distance not above 0 gives no buffer. sSideOption is the wizard's side caption key:
    ''' 78739 the left side, 78713 the right side, anything else both sides, with flat ends when
    ''' bEndOption is set, else round ends (one side is always flat ended). Without bDissolve each
    ''' buffer keeps its line's fields. With bDissolve the buffers of lines with equal values in
    ''' sDissolveFields (all lines when none is listed) are merged, and hold those fields and the
    ''' statistics of sStatisticsFields ("field 7802 rule 5274 ...") as the buffer tool writes
    ''' them (StateCopyModule.BufferStatisticName: MEAN_field, SUM_, COUNT_, FIRST_, LAST_).
    ''' bCreateMultipart writes a buffer in several parts as one multipart feature, else one
    ''' feature per part.
    ''' </summary>
    Public Function BufferPolylines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sSideOption As String, ByVal bEndOption As Boolean,
                                    ByVal dBufferDistance As Double, ByVal sBufferField As String,
                                    ByVal bDissolve As Boolean, ByVal sDissolveFields As String,
                                    ByVal sStatisticsFields As String, ByVal bCreateMultipart As Boolean) As DatasetHandle
        Dim oLayer As Layer = pInDataset.ActiveLayer
        Dim iDistance As Integer = If(String.IsNullOrWhiteSpace(sBufferField), -1, oLayer.FindFieldIndex(sBufferField.Trim(), 0))
        Dim sSide As String = LCase(Trim(If(sSideOption, "")))
        Dim dSign As Double = If(sSide = StringDecoder.Decode(78713), -1, 1)
        Dim oOptions As String() = If(sSide = StringDecoder.Decode(78739) OrElse sSide = StringDecoder.Decode(78713),
                                      {"SINGLE_SIDED=YES"}, {"ENDCAP_STYLE=" & If(bEndOption, "FLAT", "ROUND")})
        Dim oDissolve As List(Of String) = UpdateRuleParser.ParseFieldList(pInDataset, sDissolveFields, StringDecoder.Decode(5274))
        Dim oStatistics As List(Of Tuple(Of Integer, String, String)) = StateCopyModule.BufferStatistics(oLayer, sStatisticsFields)

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, If(bCreateMultipart, wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbPolygon), oLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        If bDissolve Then
            AttributeTransferTool.AddListedFields(hOut, pInDataset, oDissolve)
            For Each s As Tuple(Of Integer, String, String) In oStatistics
                StateCopyModule.AddBufferStatisticField(hOut, oLayer, s)
            Next
        Else
            hOut.CopyFields(pInDataset)
        End If

        Dim oGroups As New Dictionary(Of String, List(Of Feature))
        Dim oBuffers As New Dictionary(Of Feature, Geometry)
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            Dim d As Double = If(iDistance >= 0, f.GetFieldAsDouble(iDistance), dBufferDistance)
            If g Is Nothing OrElse g.IsEmpty() OrElse Not d > 0 Then
                f.Dispose()
            ElseIf bDissolve Then
                Dim sKey As String = String.Join(ChrW(0), oDissolve.Select(Function(s) f.GetFieldAsString(s)))
                If Not oGroups.ContainsKey(sKey) Then oGroups(sKey) = New List(Of Feature)
                oGroups(sKey).Add(f)
                oBuffers(f) = g.Buffer(dSign * d, oOptions)
            Else
                Dim oSource As Feature = f
                Using b As Geometry = g.Buffer(dSign * d, oOptions)
                    PolylineNodeTools.WritePolygons(hOut, b, bCreateMultipart, Sub(o) DatasetHandle.CopyAttributes(oSource, o))
                End Using
                f.Dispose()
            End If
            f = oLayer.GetNextFeature()
        End While

        For Each oGroup As List(Of Feature) In oGroups.Values
            Using oAll As New Geometry(wkbGeometryType.wkbMultiPolygon)
                For Each m As Feature In oGroup
                    For Each oPolygon As Geometry In PolylineNodeTools.Polygons(oBuffers(m))
                        oAll.AddGeometry(oPolygon)
                    Next
                Next
                Using u As Geometry = oAll.UnionCascaded()
                    PolylineNodeTools.WritePolygons(hOut, u, bCreateMultipart,
                        Sub(o)
                            AttributeTransferTool.CopyListedFields(oGroup(0), o, oDissolve)
                            For Each s As Tuple(Of Integer, String, String) In oStatistics
                                StateCopyModule.SetBufferStatistic(o, o.GetFieldIndex(s.Item3), s.Item2, oGroup.Where(Function(m) m.IsFieldSetAndNotNull(s.Item1)).ToList(), s.Item1)
                            Next
                        End Sub)
                End Using
            End Using
        Next
        For Each kv As KeyValuePair(Of Feature, Geometry) In oBuffers
            kv.Value.Dispose()
            kv.Key.Dispose()
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Cuts the lines where they cross or touch each other and writes two layers: sRenodedFName,
    ''' the pieces between those nodes with their line's fields and FNODE/TNODE (the nodes they
    ''' start and end at), and sOutFName, the nodes as points with NODE_ID (from 1, in the order
    ''' they are met). Returns the node layer; the piece layer is closed here.
    ''' </summary>
    Public Function RenodePolylines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sRenodedFName As String) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oPieces As List(Of PolylineNodeTools.LinePart) = PolylineNodeTools.SplitAtCrossings(PolylineNodeTools.ReadParts(pInDataset, oFeatures))
        Dim oSrs As OSGeo.OSR.SpatialReference = pInDataset.ActiveLayer.GetSpatialRef()
        Dim hLinks As DatasetHandle = DatasetHandle.CreateOutput(sRenodedFName,
            If(oPieces.Any(Function(p) p.Is3D), wkbGeometryType.wkbLineString25D, wkbGeometryType.wkbLineString), oSrs)
        Dim hNodes As DatasetHandle = Nothing
        If hLinks IsNot Nothing Then
            hLinks.CopyFields(pInDataset)
            hLinks.ActiveLayer.CreateField(New FieldDefn("FNODE", FieldType.OFTInteger), 1)
            hLinks.ActiveLayer.CreateField(New FieldDefn("TNODE", FieldType.OFTInteger), 1)
            Dim oIndex As New PolylineNodeTools.NodeIndex(0)
            For Each p As PolylineNodeTools.LinePart In oPieces
                Using o As New Feature(hLinks.ActiveLayer.GetLayerDefn())
                    o.SetGeometryDirectly(SmoothBZLine(p.Coords, p.Is3D, False))
                    DatasetHandle.CopyAttributes(oFeatures(p.Feature), o)
                    o.SetField("FNODE", oIndex.NodeOf(p.Coords(0)) + 1)
                    o.SetField("TNODE", oIndex.NodeOf(p.Coords(p.Coords.Count - 1)) + 1)
                    hLinks.ActiveLayer.CreateFeature(o)
                End Using
            Next
            hLinks.ActiveLayer.Dispose()
            hLinks.Dataset.Dispose()
            hNodes = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, oSrs)
            If hNodes IsNot Nothing Then
                hNodes.ActiveLayer.CreateField(New FieldDefn("NODE_ID", FieldType.OFTInteger), 1)
                For n As Integer = 0 To oIndex.Places.Count - 1
                    Using o As New Feature(hNodes.ActiveLayer.GetLayerDefn()), oPoint As New Geometry(wkbGeometryType.wkbPoint)
                        oPoint.AddPoint_2D(oIndex.Places(n)(0), oIndex.Places(n)(1))
                        o.SetGeometry(oPoint)
                        o.SetField("NODE_ID", n + 1)
                        hNodes.ActiveLayer.CreateFeature(o)
                    End Using
                Next
            End If
        End If
        oFeatures.ForEach(Sub(f) f.Dispose())
        Return hNodes
    End Function

    ''' <summary>
    ''' Writes the nodes of the lines (the places where line ends meet) of the kinds asked for:
    ''' dangling (one line end), pseudo (two) and regular (three or more). Each point holds
    ''' NODE_ID (from 1, in the order the nodes are met), NODE_TYPE (Dangling, Pseudo or Regular),
    ''' VALENCY (the line ends meeting there) and, when sLinkField names a field of the lines, a
    ''' text field of that name listing the values of the lines meeting there.
    ''' </summary>
    Public Function ExportNodes(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                ByVal bDangling As Boolean, ByVal bPseudo As Boolean, ByVal bRegular As Boolean,
                                ByVal sLinkField As String) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oParts As List(Of PolylineNodeTools.LinePart) = PolylineNodeTools.ReadParts(pInDataset, oFeatures)
        Dim oIndex As New PolylineNodeTools.NodeIndex(0)
        Dim oEnds As List(Of Integer()) = oParts.Select(Function(p) New Integer() {oIndex.NodeOf(p.Coords(0)), oIndex.NodeOf(p.Coords(p.Coords.Count - 1))}).ToList()
        Dim oAtNode As List(Of List(Of Integer)) = PolylineNodeTools.PiecesAtNodes(oEnds, oIndex.Places.Count, Nothing)
        Dim iLink As Integer = If(String.IsNullOrWhiteSpace(sLinkField), -1, pInDataset.ActiveLayer.FindFieldIndex(sLinkField.Trim(), 0))

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, pInDataset.ActiveLayer.GetSpatialRef())
        If hOut IsNot Nothing Then
            hOut.ActiveLayer.CreateField(New FieldDefn("NODE_ID", FieldType.OFTInteger), 1)
            hOut.ActiveLayer.CreateField(New FieldDefn("NODE_TYPE", FieldType.OFTString), 1)
            hOut.ActiveLayer.CreateField(New FieldDefn("VALENCY", FieldType.OFTInteger), 1)
            If iLink >= 0 Then hOut.ActiveLayer.CreateField(New FieldDefn(sLinkField.Trim(), FieldType.OFTString), 1)
            For n As Integer = 0 To oAtNode.Count - 1
                Dim iValency As Integer = oAtNode(n).Count
                Dim bWanted As Boolean = If(iValency = 1, bDangling, If(iValency = 2, bPseudo, bRegular))
                If Not bWanted Then Continue For
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), oPoint As New Geometry(wkbGeometryType.wkbPoint)
                    oPoint.AddPoint_2D(oIndex.Places(n)(0), oIndex.Places(n)(1))
                    o.SetGeometry(oPoint)
                    o.SetField("NODE_ID", n + 1)
                    o.SetField("NODE_TYPE", If(iValency = 1, "Dangling", If(iValency = 2, "Pseudo", "Regular")))
                    o.SetField("VALENCY", iValency)
                    If iLink >= 0 Then
                        o.SetField(3, String.Join(",", oAtNode(n).Select(Function(k) oParts(k).Feature).Distinct().Select(Function(i) oFeatures(i).GetFieldAsString(iLink))))
                    End If
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            Next
        End If
        oFeatures.ForEach(Sub(f) f.Dispose())
        Return hOut
    End Function

    ''' <summary>
    ''' What the line-network workers above share, kept in one class so the other parts of this
    ''' partial module can name their own helpers freely: the linear parts of a layer as vertex
    ''' lists, their nodes, cutting them where they cross, writing lines and polygons.
    ''' </summary>
    Friend NotInheritable Class PolylineNodeTools

        ''' <summary>Places closer than this are one node where no tolerance is given.</summary>
        Friend Const Eps As Double = 0.000000001

        ''' <summary>
        ''' A linear part of a feature (Feature: its index in the features read; Part: its number
        ''' in the feature), or a piece of one, with its vertices {x, y, z}.
        ''' </summary>
        Friend NotInheritable Class LinePart
            Friend Feature As Integer
            Friend Part As Integer
            Friend Coords As List(Of Double())
            Friend Is3D As Boolean
        End Class

        ''' <summary>
        ''' Points within the tolerance of a node's place (the first point that made it) are that node.
        ''' </summary>
        Friend NotInheritable Class NodeIndex
            Private ReadOnly _tree As New KdTree(Of Integer)(2)
            Private ReadOnly _tol As Double
            Friend ReadOnly Places As New List(Of Double())

            Friend Sub New(ByVal dTol As Double)
                _tol = Math.Max(dTol, Eps)
            End Sub

            Friend Function NodeOf(ByVal p As Double()) As Integer
                Dim q As Double() = {p(0), p(1)}
                Dim nn As AlneRix.NearestNeighbour(Of Integer) = _tree.Nearest(q, 1, _tol)
                If nn.MoveNext() Then Return nn.CurrentItem
                _tree.Insert(q, Places.Count)
                Places.Add(p)
                Return Places.Count - 1
            End Function
        End Class

        ''' <summary>
        ''' Every feature of the layer into oFeatures (kept open for their fields), and the linear
        ''' parts of their geometries, in reading order.
        ''' </summary>
        Friend Shared Function ReadParts(ByVal h As DatasetHandle, ByVal oFeatures As List(Of Feature)) As List(Of LinePart)
            Dim oParts As New List(Of LinePart)
            h.ActiveLayer.ResetReading()
            Dim f As Feature = h.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                If f.GetGeometryRef() IsNot Nothing Then AddParts(f.GetGeometryRef(), oFeatures.Count, f.GetGeometryRef().Is3D() <> 0, oParts)
                oFeatures.Add(f)
                f = h.ActiveLayer.GetNextFeature()
            End While
            Return oParts
        End Function

        Private Shared Sub AddParts(ByVal g As Geometry, ByVal iFeature As Integer, ByVal b3D As Boolean, ByVal oParts As List(Of LinePart))
            If g.GetGeometryCount() > 0 Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    AddParts(g.GetGeometryRef(i), iFeature, b3D, oParts)
                Next
                Return
            End If
            If g.GetPointCount() < 2 Then Return
            Dim oCoords As New List(Of Double())
            For i As Integer = 0 To g.GetPointCount() - 1
                Dim a(2) As Double
                g.GetPoint(i, a)
                oCoords.Add(a)
            Next
            Dim iPart As Integer = If(oParts.Count > 0 AndAlso oParts(oParts.Count - 1).Feature = iFeature, oParts(oParts.Count - 1).Part + 1, 0)
            oParts.Add(New LinePart With {.Feature = iFeature, .Part = iPart, .Coords = oCoords, .Is3D = b3D})
        End Sub

        ''' <summary>
        ''' The parts (indexes) whose ends meet at each node, once per end; with bKeep only those kept.
        ''' </summary>
        Friend Shared Function PiecesAtNodes(ByVal oEnds As List(Of Integer()), ByVal iNodes As Integer, ByVal bKeep As Boolean()) As List(Of List(Of Integer))
            Dim oAt As List(Of List(Of Integer)) = Enumerable.Range(0, iNodes).Select(Function(n) New List(Of Integer)).ToList()
            For k As Integer = 0 To oEnds.Count - 1
                If bKeep IsNot Nothing AndAlso Not bKeep(k) Then Continue For
                oAt(oEnds(k)(0)).Add(k)
                oAt(oEnds(k)(1)).Add(k)
            Next
            Return oAt
        End Function

        ''' <summary>
        ''' The pieces of the parts between the places where they cross or touch each other (both
        ''' ends of a shared stretch), in part order. A cut takes the crossing's place and the
        ''' part's own z there.
        ''' </summary>
        Friend Shared Function SplitAtCrossings(ByVal oParts As List(Of LinePart)) As List(Of LinePart)
            Dim oLines As List(Of Geometry) = oParts.Select(Function(p) SmoothBZLine(p.Coords, False, False)).ToList()
            Dim oBoxes As New List(Of OSGeo.OGR.Envelope)
            For Each g As Geometry In oLines
                Dim e As New OSGeo.OGR.Envelope()
                g.GetEnvelope(e)
                oBoxes.Add(e)
            Next
            Dim oCuts As List(Of List(Of Double())) = oParts.Select(Function(p) New List(Of Double())).ToList()
            For i As Integer = 0 To oParts.Count - 1
                For j As Integer = i + 1 To oParts.Count - 1
                    If oBoxes(i).MaxX < oBoxes(j).MinX OrElse oBoxes(j).MaxX < oBoxes(i).MinX OrElse
                       oBoxes(i).MaxY < oBoxes(j).MinY OrElse oBoxes(j).MaxY < oBoxes(i).MinY Then Continue For
                    Using x As Geometry = oLines(i).Intersection(oLines(j))
                        If x Is Nothing Then Continue For
                        Dim oMeet As New List(Of Double())
                        AddEndPoints(x, oMeet)
                        oCuts(i).AddRange(oMeet)
                        oCuts(j).AddRange(oMeet)
                    End Using
                Next
            Next
            oLines.ForEach(Sub(g) g.Dispose())
            Dim oPieces As New List(Of LinePart)
            For i As Integer = 0 To oParts.Count - 1
                CutAt(oParts(i), oCuts(i), oPieces)
            Next
            Return oPieces
        End Function

        Private Shared Sub AddEndPoints(ByVal g As Geometry, ByVal oPoints As List(Of Double()))
            If g.GetGeometryCount() > 0 Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    AddEndPoints(g.GetGeometryRef(i), oPoints)
                Next
            ElseIf g.GetPointCount() > 0 Then
                oPoints.Add({g.GetX(0), g.GetY(0)})
                If g.GetPointCount() > 1 Then oPoints.Add({g.GetX(g.GetPointCount() - 1), g.GetY(g.GetPointCount() - 1)})
            End If
        End Sub

        Private Shared Sub CutAt(ByVal oPart As LinePart, ByVal oCuts As List(Of Double()), ByVal oPieces As List(Of LinePart))
            Dim c As List(Of Double()) = oPart.Coords
            ' Each cut on the segment nearest it, at its fraction along that segment.
            Dim oAt As New List(Of Tuple(Of Integer, Double, Double()))
            For Each p As Double() In oCuts
                Dim iSeg As Integer = 0, dT As Double = 0, dBest As Double = Double.MaxValue
                For s As Integer = 0 To c.Count - 2
                    Dim t As Double = Fraction(c(s), c(s + 1), p)
                    Dim d As Double = Distance(Lerp(c(s), c(s + 1), t), p)
                    If d < dBest Then
                        dBest = d
                        iSeg = s
                        dT = t
                    End If
                Next
                Dim q As Double() = Lerp(c(iSeg), c(iSeg + 1), dT)
                oAt.Add(Tuple.Create(iSeg, dT, New Double() {p(0), p(1), q(2)}))
            Next
            oAt.Sort(Function(a, b) If(a.Item1 <> b.Item1, a.Item1.CompareTo(b.Item1), a.Item2.CompareTo(b.Item2)))
            Dim oCur As New List(Of Double()) From {c(0)}
            Dim k As Integer = 0
            For s As Integer = 0 To c.Count - 2
                While k < oAt.Count AndAlso oAt(k).Item1 = s
                    AddVertex(oCur, oAt(k).Item3)
                    If oCur.Count > 1 Then
                        oPieces.Add(New LinePart With {.Feature = oPart.Feature, .Part = oPart.Part, .Coords = oCur, .Is3D = oPart.Is3D})
                        oCur = New List(Of Double()) From {oAt(k).Item3}
                    End If
                    k += 1
                End While
                AddVertex(oCur, c(s + 1))
            Next
            If oCur.Count > 1 Then oPieces.Add(New LinePart With {.Feature = oPart.Feature, .Part = oPart.Part, .Coords = oCur, .Is3D = oPart.Is3D})
        End Sub

        Private Shared Sub AddVertex(ByVal oCoords As List(Of Double()), ByVal p As Double())
            If Distance(oCoords(oCoords.Count - 1), p) > Eps Then oCoords.Add(p)
        End Sub

        Friend Shared Function Distance(ByVal a As Double(), ByVal b As Double()) As Double
            Return Math.Sqrt((a(0) - b(0)) * (a(0) - b(0)) + (a(1) - b(1)) * (a(1) - b(1)))
        End Function

        ''' <summary>The fraction (0 to 1) along segment a-b of the point nearest p.</summary>
        Friend Shared Function Fraction(ByVal a As Double(), ByVal b As Double(), ByVal p As Double()) As Double
            Dim dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
            If dx = 0 AndAlso dy = 0 Then Return 0
            Return Math.Max(0, Math.Min(1, ((p(0) - a(0)) * dx + (p(1) - a(1)) * dy) / (dx * dx + dy * dy)))
        End Function

        Friend Shared Function Lerp(ByVal a As Double(), ByVal b As Double(), ByVal t As Double) As Double()
            Return {a(0) + t * (b(0) - a(0)), a(1) + t * (b(1) - a(1)), a(2) + t * (b(2) - a(2))}
        End Function

        Friend Shared Function Length(ByVal oCoords As List(Of Double())) As Double
            Dim d As Double = 0
            For i As Integer = 1 To oCoords.Count - 1
                d += Distance(oCoords(i - 1), oCoords(i))
            Next
            Return d
        End Function

        ''' <summary>Writes oLines (if any) as one feature with oSource's fields: a line, or a multiline.</summary>
        Friend Shared Sub WriteLines(ByVal hOut As DatasetHandle, ByVal oSource As Feature, ByVal oLines As List(Of List(Of Double())), ByVal b3D As Boolean)
            If oLines.Count = 0 Then Return
            Dim g As Geometry = SmoothBZLine(oLines(0), b3D, False)
            If oLines.Count > 1 Then
                g = New Geometry(wkbGeometryType.wkbMultiLineString)
                oLines.ForEach(Sub(l) g.AddGeometryDirectly(SmoothBZLine(l, b3D, False)))
            End If
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                o.SetGeometryDirectly(g)
                DatasetHandle.CopyAttributes(oSource, o)
                hOut.ActiveLayer.CreateFeature(o)
            End Using
        End Sub

        ''' <summary>A copy of g with the vertex order of every part reversed, and a multiline's parts in reverse order.</summary>
        Friend Shared Function Reversed(ByVal g As Geometry) As Geometry
            Dim n As Integer = g.GetGeometryCount()
            If n = 0 Then
                Dim r As Geometry = g.Clone()
                Dim m As Integer = g.GetPointCount()
                Dim b3D As Boolean = g.Is3D() <> 0, bM As Boolean = g.IsMeasured() <> 0
                Dim a(3) As Double
                For i As Integer = 0 To m - 1
                    g.GetPointZM(m - 1 - i, a)
                    If b3D AndAlso bM Then
                        r.SetPointZM(i, a(0), a(1), a(2), a(3))
                    ElseIf b3D Then
                        r.SetPoint(i, a(0), a(1), a(2))
                    ElseIf bM Then
                        r.SetPointM(i, a(0), a(1), a(3))
                    Else
                        r.SetPoint_2D(i, a(0), a(1))
                    End If
                Next
                Return r
            End If
            Dim bMultiLine As Boolean = (CInt(g.GetGeometryType()) And &H7FFFFFFF) Mod 1000 = wkbGeometryType.wkbMultiLineString
            Dim oOut As New Geometry(g.GetGeometryType())
            For k As Integer = 0 To n - 1
                oOut.AddGeometryDirectly(Reversed(g.GetGeometryRef(If(bMultiLine, n - 1 - k, k))))
            Next
            Return oOut
        End Function

        ''' <summary>The polygons of a polygon, multipolygon or collection.</summary>
        Friend Shared Function Polygons(ByVal g As Geometry) As List(Of Geometry)
            Dim oList As New List(Of Geometry)
            If g Is Nothing OrElse g.IsEmpty() Then Return oList
            If (CInt(g.GetGeometryType()) And &H7FFFFFFF) Mod 1000 = wkbGeometryType.wkbPolygon Then
                oList.Add(g)
            Else
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    oList.AddRange(Polygons(g.GetGeometryRef(i)))
                Next
            End If
            Return oList
        End Function

        ''' <summary>
        ''' Writes the polygons of g as one multipolygon feature (bMultipart) or one feature each;
        ''' setFields fills in each feature's fields.
        ''' </summary>
        Friend Shared Sub WritePolygons(ByVal hOut As DatasetHandle, ByVal g As Geometry, ByVal bMultipart As Boolean, ByVal setFields As Action(Of Feature))
            Dim oList As List(Of Geometry) = Polygons(g)
            If oList.Count = 0 Then Return
            Dim oShapes As New List(Of Geometry)
            If bMultipart Then
                Dim m As New Geometry(wkbGeometryType.wkbMultiPolygon)
                oList.ForEach(Sub(p) m.AddGeometry(p))
                oShapes.Add(m)
            Else
                oShapes.AddRange(oList.Select(Function(p) p.Clone()))
            End If
            For Each oShape As Geometry In oShapes
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    o.SetGeometryDirectly(oShape)
                    setFields(o)
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            Next
        End Sub

        ''' <summary>The rule of a wizard grid entry: the text before 7802 (which may be followed by a second field).</summary>
        Friend Shared Function RuleName(ByVal sRule As String) As String
            Dim s As String = If(sRule, "")
            Dim k As Integer = s.IndexOf(StringDecoder.Decode(7802), StringComparison.Ordinal)
            Return If(k >= 0, s.Substring(0, k), s).Trim()
        End Function

    End Class

End Module
End Namespace
