Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Cleans the lines within dFuzzy: vertices closer than dFuzzy are snapped together; lines are
    ''' split where they cross, touch or overlap (a line end within dFuzzy of another line counts),
    ''' except, when sSortField (the wizard's "do not split polylines using" field) is given, between
    ''' lines whose values in that field differ; a piece that repeats an earlier piece is dropped and
    ''' written, with its attributes, to sDuplFName when a name is given; the pieces of one line that
    ''' meet where no other piece ends are merged again. Each piece keeps its line's attributes, Z
    ''' and M. sRMergedLayer is the entry point's name for this merged result; the worker writes it
    ''' straight to sOutFName. Returns Nothing when sSortField is not a field of the input or an
    ''' output cannot be created.
    ''' </summary>
    Public Function CleanPolylinesRMerge(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                         ByVal dFuzzy As Double, ByVal sDuplFName As String,
                                         ByVal sSortField As String, ByVal sRMergedLayer As String) As DatasetHandle
        Dim oLayer As Layer = pInTL.ActiveLayer
        Dim iField As Integer = -1
        If Not String.IsNullOrEmpty(sSortField) Then
            iField = oLayer.GetLayerDefn().GetFieldIndex(sSortField)
            If iField < 0 Then Return Nothing
        End If
        Dim dTol As Double = Math.Max(dFuzzy, 0.000000001)

        ' Read the line parts; each remembers its feature and its value in the split field.
        Dim feats As New List(Of Feature)
        Dim lines As New List(Of CleanRMergeLine)
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing Then
                For Each pts As List(Of Double()) In DistanceSelectors.SmoothBZParts(f.GetGeometryRef())
                    If pts.Count < 2 Then Continue For
                    lines.Add(New CleanRMergeLine With {.Owner = feats.Count, .Points = pts,
                                                       .Key = If(iField < 0, "", f.GetFieldAsString(iField))})
                Next
            End If
            feats.Add(f)
            f = oLayer.GetNextFeature()
        End While

        ' Snap the vertices within the tolerance, then find where the lines meet.
        Dim nodes As New CleanRMergeNodes(dTol)
        For Each l As CleanRMergeLine In lines
            For Each p As Double() In l.Points
                Dim q As Double() = nodes.Points(nodes.Find(p(0), p(1)))
                p(0) = q(0)
                p(1) = q(1)
            Next
        Next
        Dim boxes As List(Of Double()) = lines.Select(Function(l) New Double() {l.Points.Min(Function(p) p(0)) - dTol, l.Points.Min(Function(p) p(1)) - dTol,
                                                                                 l.Points.Max(Function(p) p(0)) + dTol, l.Points.Max(Function(p) p(1)) + dTol}).ToList()
        For i As Integer = 0 To lines.Count - 1
            For j As Integer = i + 1 To lines.Count - 1
                If lines(i).Key <> lines(j).Key OrElse boxes(i)(0) > boxes(j)(2) OrElse boxes(j)(0) > boxes(i)(2) OrElse
                   boxes(i)(1) > boxes(j)(3) OrElse boxes(j)(1) > boxes(i)(3) Then Continue For
                CleanRMergeIntersect(lines(i), lines(j), dTol)
            Next
        Next

        ' Cut the lines into pieces; a piece repeating an earlier one is a duplicate.
        Dim kept As New List(Of CleanRMergePiece), dupl As New List(Of CleanRMergePiece)
        Dim keptByEnds As New Dictionary(Of String, List(Of CleanRMergePiece))
        For Each l As CleanRMergeLine In lines
            For Each pts As List(Of Double()) In CleanRMergeCut(l, dTol)
                Dim pc As New CleanRMergePiece With {.Line = l, .Points = pts,
                    .FromNode = nodes.Find(pts(0)(0), pts(0)(1)), .ToNode = nodes.Find(pts(pts.Count - 1)(0), pts(pts.Count - 1)(1))}
                If pc.FromNode = pc.ToNode AndAlso CleanRMergeLength(pts) <= dTol Then Continue For
                pts(0)(0) = nodes.Points(pc.FromNode)(0) : pts(0)(1) = nodes.Points(pc.FromNode)(1)
                pts(pts.Count - 1)(0) = nodes.Points(pc.ToNode)(0) : pts(pts.Count - 1)(1) = nodes.Points(pc.ToNode)(1)
                Dim sEnds As String = Math.Min(pc.FromNode, pc.ToNode) & "," & Math.Max(pc.FromNode, pc.ToNode)
                If Not keptByEnds.ContainsKey(sEnds) Then keptByEnds(sEnds) = New List(Of CleanRMergePiece)
                If keptByEnds(sEnds).Any(Function(k) CleanRMergeSame(k, pc, dTol)) Then
                    dupl.Add(pc)
                Else
                    kept.Add(pc)
                    keptByEnds(sEnds).Add(pc)
                End If
            Next
        Next

        ' The pieces are single lines with the input's Z and M.
        Dim iType As Integer = CInt(oLayer.GetGeomType())
        Dim eType As wkbGeometryType = CType(iType - (iType And &H7FFFFFFF) Mod 1000 + wkbGeometryType.wkbLineString, wkbGeometryType)
        Try
            If Not String.IsNullOrWhiteSpace(sDuplFName) Then
                Dim oDupl As DatasetHandle = CleanRMergeWrite(sDuplFName, eType, pInTL, feats, CleanRMergeJoin(dupl))
                If oDupl Is Nothing Then Return Nothing
                oDupl.ActiveLayer.Dispose()
                oDupl.Dataset.Dispose()
            End If
            Return CleanRMergeWrite(sOutFName, eType, pInTL, feats, CleanRMergeJoin(kept))
        Finally
            For Each f In feats
                f.Dispose()
            Next
        End Try
    End Function

    Private Class CleanRMergeLine
        Public Owner As Integer
        Public Key As String
        Public Points As List(Of Double())
        ''' <summary>Where the line is cut: segment index + position along it (0..1), and the point.</summary>
        Public Cuts As New List(Of KeyValuePair(Of Double, Double()))
    End Class

    Private Class CleanRMergePiece
        Public Line As CleanRMergeLine
        Public Points As List(Of Double())
        Public FromNode As Integer
        Public ToNode As Integer
    End Class

    ''' <summary>
    ''' Points merged within a tolerance: Find answers the first point stored within it, or stores a new one.
    ''' </summary>
    Private Class CleanRMergeNodes
        Public ReadOnly Points As New List(Of Double())
        Private ReadOnly _tol As Double
        Private ReadOnly _cells As New Dictionary(Of String, List(Of Integer))

        Public Sub New(ByVal dTol As Double)
            _tol = dTol
        End Sub

        Public Function Find(ByVal x As Double, ByVal y As Double) As Integer
            Dim cx As Long = CLng(Math.Floor(x / _tol)), cy As Long = CLng(Math.Floor(y / _tol))
            For i As Long = cx - 1 To cx + 1
                For j As Long = cy - 1 To cy + 1
                    Dim ids As List(Of Integer) = Nothing
                    If Not _cells.TryGetValue(i & "," & j, ids) Then Continue For
                    For Each id As Integer In ids
                        If Math.Sqrt((Points(id)(0) - x) ^ 2 + (Points(id)(1) - y) ^ 2) <= _tol Then Return id
                    Next
                Next
            Next
            Points.Add({x, y})
            Dim sKey As String = cx & "," & cy
            If Not _cells.ContainsKey(sKey) Then _cells(sKey) = New List(Of Integer)
            _cells(sKey).Add(Points.Count - 1)
            Return Points.Count - 1
        End Function
    End Class

    ''' <summary>
    ''' Marks where two lines meet: a proper crossing of two segments cuts both there; a segment end
    ''' within dTol of the other line's segment cuts that segment at the end's point (and its own line
    ''' at its vertex), which also covers touching and overlapping runs.
    ''' </summary>
    Private Sub CleanRMergeIntersect(ByVal a As CleanRMergeLine, ByVal b As CleanRMergeLine, ByVal dTol As Double)
        For i As Integer = 0 To a.Points.Count - 2
            Dim p1 As Double() = a.Points(i), p2 As Double() = a.Points(i + 1)
            For j As Integer = 0 To b.Points.Count - 2
                Dim q1 As Double() = b.Points(j), q2 As Double() = b.Points(j + 1)
                If Math.Min(p1(0), p2(0)) > Math.Max(q1(0), q2(0)) + dTol OrElse Math.Max(p1(0), p2(0)) < Math.Min(q1(0), q2(0)) - dTol OrElse
                   Math.Min(p1(1), p2(1)) > Math.Max(q1(1), q2(1)) + dTol OrElse Math.Max(p1(1), p2(1)) < Math.Min(q1(1), q2(1)) - dTol Then Continue For
                Dim rx As Double = p2(0) - p1(0), ry As Double = p2(1) - p1(1)
                Dim sx As Double = q2(0) - q1(0), sy As Double = q2(1) - q1(1)
                Dim d As Double = rx * sy - ry * sx
                If d <> 0 Then
                    Dim t As Double = ((q1(0) - p1(0)) * sy - (q1(1) - p1(1)) * sx) / d
                    Dim u As Double = ((q1(0) - p1(0)) * ry - (q1(1) - p1(1)) * rx) / d
                    If t > 0 AndAlso t < 1 AndAlso u > 0 AndAlso u < 1 Then
                        Dim x As Double() = {p1(0) + t * rx, p1(1) + t * ry}
                        a.Cuts.Add(New KeyValuePair(Of Double, Double())(i + t, x))
                        b.Cuts.Add(New KeyValuePair(Of Double, Double())(j + u, x))
                    End If
                End If
                CleanRMergeTouch(a, i, b, j, 0, dTol)
                CleanRMergeTouch(a, i, b, j, 1, dTol)
                CleanRMergeTouch(b, j, a, i, 0, dTol)
                CleanRMergeTouch(b, j, a, i, 1, dTol)
            Next
        Next
    End Sub

    ''' <summary>
    ''' When the end iEnd (0 or 1) of segment j of b lies within dTol of segment i of a, both lines
    ''' are cut at that end's point.
    ''' </summary>
    Private Sub CleanRMergeTouch(ByVal a As CleanRMergeLine, ByVal i As Integer, ByVal b As CleanRMergeLine, ByVal j As Integer,
                                 ByVal iEnd As Integer, ByVal dTol As Double)
        Dim q As Double() = b.Points(j + iEnd), t As Double
        If DistanceSelectors.SmoothBZSegmentDistance(q, a.Points(i), a.Points(i + 1), t) > dTol Then Return
        Dim x As Double() = {q(0), q(1)}
        a.Cuts.Add(New KeyValuePair(Of Double, Double())(i + t, x))
        b.Cuts.Add(New KeyValuePair(Of Double, Double())(j + iEnd, x))
    End Sub

    ''' <summary>
    ''' The line cut at its marks in order along it; the cut point comes from the mark, Z and M are
    ''' interpolated. A point within dTol of the one before it is left out.
    ''' </summary>
    Private Function CleanRMergeCut(ByVal l As CleanRMergeLine, ByVal dTol As Double) As List(Of List(Of Double()))
        Dim pieces As New List(Of List(Of Double()))
        Dim cuts As List(Of KeyValuePair(Of Double, Double())) = l.Cuts.OrderBy(Function(c) c.Key).ToList()
        Dim cur As New List(Of Double()) From {CType(l.Points(0).Clone(), Double())}
        Dim iCut As Integer = 0
        For i As Integer = 0 To l.Points.Count - 2
            Dim a As Double() = l.Points(i), b As Double() = l.Points(i + 1)
            While iCut < cuts.Count AndAlso cuts(iCut).Key <= i + 1
                Dim t As Double = cuts(iCut).Key - i
                Dim x As Double() = {cuts(iCut).Value(0), cuts(iCut).Value(1), a(2) + t * (b(2) - a(2)), a(3) + t * (b(3) - a(3))}
                CleanRMergeAdd(cur, x, dTol)
                If cur.Count > 1 Then
                    pieces.Add(cur)
                    cur = New List(Of Double()) From {x}
                End If
                iCut += 1
            End While
            CleanRMergeAdd(cur, CType(b.Clone(), Double()), dTol)
        Next
        If cur.Count > 1 Then pieces.Add(cur)
        Return pieces
    End Function

    Private Sub CleanRMergeAdd(ByVal pts As List(Of Double()), ByVal p As Double(), ByVal dTol As Double)
        Dim q As Double() = pts(pts.Count - 1)
        If Math.Sqrt((q(0) - p(0)) ^ 2 + (q(1) - p(1)) ^ 2) > dTol Then pts.Add(p)
    End Sub

    Private Function CleanRMergeLength(ByVal pts As List(Of Double())) As Double
        Dim d As Double = 0
        For i As Integer = 1 To pts.Count - 1
            d += Math.Sqrt((pts(i)(0) - pts(i - 1)(0)) ^ 2 + (pts(i)(1) - pts(i - 1)(1)) ^ 2)
        Next
        Return d
    End Function

    ''' <summary>Same ends and the same vertices within dTol, in either direction.</summary>
    Private Function CleanRMergeSame(ByVal a As CleanRMergePiece, ByVal b As CleanRMergePiece, ByVal dTol As Double) As Boolean
        If a.Points.Count <> b.Points.Count Then Return False
        Dim n As Integer = a.Points.Count
        Dim bForward As Boolean = a.FromNode = b.FromNode AndAlso a.ToNode = b.ToNode
        Dim bBackward As Boolean = a.FromNode = b.ToNode AndAlso a.ToNode = b.FromNode
        For i As Integer = 0 To n - 1
            Dim p As Double() = a.Points(i), qf As Double() = b.Points(i), qb As Double() = b.Points(n - 1 - i)
            bForward = bForward AndAlso Math.Sqrt((p(0) - qf(0)) ^ 2 + (p(1) - qf(1)) ^ 2) <= dTol
            bBackward = bBackward AndAlso Math.Sqrt((p(0) - qb(0)) ^ 2 + (p(1) - qb(1)) ^ 2) <= dTol
        Next
        Return bForward OrElse bBackward
    End Function

    ''' <summary>
    ''' Joins consecutive pieces of one line where the first ends at the node the next starts from
    ''' and no other piece of the set ends there.
    ''' </summary>
    Private Function CleanRMergeJoin(ByVal pieces As List(Of CleanRMergePiece)) As List(Of CleanRMergePiece)
        Dim degree As New Dictionary(Of Integer, Integer)
        For Each pc As CleanRMergePiece In pieces
            For Each iNode As Integer In {pc.FromNode, pc.ToNode}
                degree(iNode) = If(degree.ContainsKey(iNode), degree(iNode), 0) + 1
            Next
        Next
        Dim res As New List(Of CleanRMergePiece)
        For Each pc As CleanRMergePiece In pieces
            Dim last As CleanRMergePiece = If(res.Count > 0, res(res.Count - 1), Nothing)
            If last IsNot Nothing AndAlso last.Line Is pc.Line AndAlso last.ToNode = pc.FromNode AndAlso degree(pc.FromNode) = 2 Then
                last.Points.AddRange(pc.Points.Skip(1))
                last.ToNode = pc.ToNode
            Else
                res.Add(New CleanRMergePiece With {.Line = pc.Line, .Points = New List(Of Double())(pc.Points),
                                                  .FromNode = pc.FromNode, .ToNode = pc.ToNode})
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Writes the pieces as lines of eType with their feature's attributes into a new output.
    ''' </summary>
    Private Function CleanRMergeWrite(ByVal sName As String, ByVal eType As wkbGeometryType, ByVal pInTL As DatasetHandle,
                                      ByVal feats As List(Of Feature), ByVal pieces As List(Of CleanRMergePiece)) As DatasetHandle
        Dim oOut As DatasetHandle = DatasetHandle.CreateOutput(sName, eType, pInTL.ActiveLayer.GetSpatialRef())
        If oOut Is Nothing Then Return Nothing
        oOut.CopyFields(pInTL)
        For Each pc As CleanRMergePiece In pieces
            Dim gIn As Geometry = feats(pc.Line.Owner).GetGeometryRef()
            Using g As Geometry = DistanceSelectors.SmoothBZLine(pc.Points, gIn.Is3D() <> 0, gIn.IsMeasured() <> 0)
                FeatureGenerator.WriteGeneratedFeature(oOut, g, feats(pc.Line.Owner))
            End Using
        Next
        Return oOut
    End Function

End Module
End Namespace
