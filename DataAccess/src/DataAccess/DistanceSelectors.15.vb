Option Strict On

Imports OSGeo.OGR
Imports MelroDor

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ''' <summary>
    ''' Reverses lines so that Z falls (bDownSlope) or rises along them: a line whose first vertex
    ''' lies lower (bDownSlope) or higher than its last is written reversed, any other as it is. A
    ''' multipart line is judged by its first and last vertex and reversed whole (parts and their
    ''' order). Attributes, Z and M are kept.
    ''' </summary>
    Public Function FlipPolylinesZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                   ByVal bDownSlope As Boolean) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(pInTL, sOutFName, pInTL.ActiveLayer.GetGeomType(), pInTL.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Dim parts As List(Of List(Of Double())) = SmoothBZParts(g)
                If parts.Count = 0 OrElse parts(0).Count = 0 Then Return g.Clone()
                Dim dFirstZ As Double = parts(0)(0)(2)
                Dim dLastZ As Double = parts(parts.Count - 1)(parts(parts.Count - 1).Count - 1)(2)
                If (bDownSlope AndAlso dFirstZ < dLastZ) OrElse (Not bDownSlope AndAlso dFirstZ > dLastZ) Then
                    parts.Reverse()
                    For Each p As List(Of Double()) In parts
                        p.Reverse()
                    Next
                End If
                Return SmoothBZBuild(g, parts)
            End Function)
    End Function

    ''' <summary>
    ''' Generalizes (bGeneralize True: Douglas-Peucker, no vertex further than dTolerance from the
    ''' simplified line) or densifies (False: extra vertices so that no segment is longer than
    ''' dTolerance) the lines, Z and M kept or interpolated. A tolerance of 0 or less leaves the
    ''' lines as they are.
    ''' </summary>
    Public Function GenerDensifyPolylinesSmoothBZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                                  ByVal dTolerance As Double, ByVal bGeneralize As Boolean) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(pInTL, sOutFName, pInTL.ActiveLayer.GetGeomType(), pInTL.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Dim parts As New List(Of List(Of Double()))
                For Each p As List(Of Double()) In SmoothBZParts(g)
                    parts.Add(If(bGeneralize, SmoothBZGeneralize(p, dTolerance), SmoothBZDensify(p, dTolerance)))
                Next
                Return SmoothBZBuild(g, parts)
            End Function)
    End Function

    ''' <summary>
    ''' Smooths lines by sSmoothMethod, keeping Z and M (smoothed like X and Y): cGeomSmoothedByBezier
    ''' is a piecewise cubic Bezier through the vertices (tangents from the neighbours),
    ''' cGeomSmoothedByTension the same curve under tension iShapeParameter (1..100: 100 follows the
    ''' straight segments), cGeomSmoothedBySpline a clamped uniform B-spline of degree iShapeParameter
    ''' with the vertices as control points. Each input segment gives iSmoothness curve points; the
    ''' ends stay. dDensify above 0 densifies the line first, dGeneralize above 0 generalizes the
    ''' curve after.
    ''' </summary>
    Public Function InterpolatePolylinesZ(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                          ByVal sSmoothMethod As String, ByVal iSmoothness As Integer,
                                          ByVal iShapeParameter As Integer, ByVal dDensify As Double,
                                          ByVal dGeneralize As Double) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(pInTL, sOutFName, pInTL.ActiveLayer.GetGeomType(), pInTL.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Dim parts As New List(Of List(Of Double()))
                For Each p As List(Of Double()) In SmoothBZParts(g)
                    p = SmoothBZDensify(p, dDensify)
                    Select Case sSmoothMethod
                        Case cGeomSmoothedBySpline
                            p = SmoothBZBSpline(p, iSmoothness, iShapeParameter)
                        Case cGeomSmoothedByTension
                            p = SmoothBZCardinal(p, iSmoothness, iShapeParameter / 100.0)
                        Case Else
                            p = SmoothBZCardinal(p, iSmoothness, 0)
                    End Select
                    parts.Add(SmoothBZGeneralize(p, dGeneralize))
                Next
                Return SmoothBZBuild(g, parts)
            End Function)
    End Function

    ''' <summary>
    ''' The vertices {x, y, z, m} of each line part (one for a line, one per part for a multiline).
    ''' </summary>
    Friend Function SmoothBZParts(ByVal g As Geometry) As List(Of List(Of Double()))
        Dim parts As New List(Of List(Of Double()))
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                parts.AddRange(SmoothBZParts(g.GetGeometryRef(i)))
            Next
            Return parts
        End If
        Dim pts As New List(Of Double())
        For i As Integer = 0 To g.GetPointCount() - 1
            Dim p(3) As Double
            g.GetPointZM(i, p)
            pts.Add(p)
        Next
        parts.Add(pts)
        Return parts
    End Function

    ''' <summary>
    ''' A geometry of gLike's type (line or multiline, its Z and M) made of the parts.
    ''' </summary>
    Private Function SmoothBZBuild(ByVal gLike As Geometry, ByVal parts As List(Of List(Of Double()))) As Geometry
        Dim lines As New List(Of Geometry)
        For Each pts As List(Of Double()) In parts
            lines.Add(SmoothBZLine(pts, gLike.Is3D() <> 0, gLike.IsMeasured() <> 0))
        Next
        If gLike.GetGeometryCount() = 0 AndAlso lines.Count = 1 Then Return lines(0)
        Dim g As New Geometry(gLike.GetGeometryType())
        For Each l As Geometry In lines
            g.AddGeometryDirectly(l)
        Next
        Return g
    End Function

    ''' <summary>
    ''' A line (or, with eType, a linear ring) of the vertices {x, y, z, m}, with Z (bZ) and M (bM)
    ''' or without.
    ''' </summary>
    Friend Function SmoothBZLine(ByVal pts As IEnumerable(Of Double()), ByVal bZ As Boolean, ByVal bM As Boolean,
                                 Optional ByVal eType As wkbGeometryType = wkbGeometryType.wkbLineString) As Geometry
        Dim l As New Geometry(eType)
        For Each p As Double() In pts
            If bZ AndAlso bM Then
                l.AddPointZM(p(0), p(1), p(2), p(3))
            ElseIf bZ Then
                l.AddPoint(p(0), p(1), p(2))
            ElseIf bM Then
                l.AddPointM(p(0), p(1), p(3))
            Else
                l.AddPoint_2D(p(0), p(1))
            End If
        Next
        Return l
    End Function

    ''' <summary>
    ''' Extra vertices so that no segment is longer than dTolerance: each segment is cut into equal
    ''' pieces, Z and M interpolated. A tolerance of 0 or less leaves the vertices.
    ''' </summary>
    Friend Function SmoothBZDensify(ByVal pts As List(Of Double()), ByVal dTolerance As Double) As List(Of Double())
        If dTolerance <= 0 OrElse pts.Count < 2 Then Return pts
        Dim res As New List(Of Double()) From {pts(0)}
        For i As Integer = 1 To pts.Count - 1
            Dim a As Double() = pts(i - 1), b As Double() = pts(i)
            Dim dLen As Double = Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2)
            Dim n As Integer = CInt(Math.Max(1, Math.Ceiling(dLen / dTolerance - 0.000000001)))
            For k As Integer = 1 To n - 1
                res.Add(SmoothBZLerp(a, b, k / n))
            Next
            res.Add(b)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Douglas-Peucker: the ends stay, and a vertex stays when it lies further than dTolerance from
    ''' the chord of the run it splits. A tolerance of 0 or less leaves the vertices.
    ''' </summary>
    Friend Function SmoothBZGeneralize(ByVal pts As List(Of Double()), ByVal dTolerance As Double) As List(Of Double())
        If dTolerance <= 0 OrElse pts.Count < 3 Then Return pts
        Dim keep(pts.Count - 1) As Boolean
        keep(0) = True
        keep(pts.Count - 1) = True
        Dim runs As New Stack(Of Integer())
        runs.Push({0, pts.Count - 1})
        While runs.Count > 0
            Dim r As Integer() = runs.Pop()
            Dim iFar As Integer = -1, dFar As Double = dTolerance, dAt As Double
            For i As Integer = r(0) + 1 To r(1) - 1
                Dim d As Double = SmoothBZSegmentDistance(pts(i), pts(r(0)), pts(r(1)), dAt)
                If d > dFar Then
                    dFar = d
                    iFar = i
                End If
            Next
            If iFar > 0 Then
                keep(iFar) = True
                runs.Push({r(0), iFar})
                runs.Push({iFar, r(1)})
            End If
        End While
        Dim res As New List(Of Double())
        For i As Integer = 0 To pts.Count - 1
            If keep(i) Then res.Add(pts(i))
        Next
        Return res
    End Function

    ''' <summary>Distance of p from segment a-b; t is where along it (0..1) the nearest point lies.</summary>
    Friend Function SmoothBZSegmentDistance(ByVal p As Double(), ByVal a As Double(), ByVal b As Double(), ByRef t As Double) As Double
        Dim dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
        Dim dLen2 As Double = dx * dx + dy * dy
        t = 0
        If dLen2 > 0 Then t = Math.Max(0, Math.Min(1, ((p(0) - a(0)) * dx + (p(1) - a(1)) * dy) / dLen2))
        Return Math.Sqrt((a(0) + t * dx - p(0)) ^ 2 + (a(1) + t * dy - p(1)) ^ 2)
    End Function

    Friend Function SmoothBZLerp(ByVal a As Double(), ByVal b As Double(), ByVal t As Double) As Double()
        Return {a(0) + t * (b(0) - a(0)), a(1) + t * (b(1) - a(1)), a(2) + t * (b(2) - a(2)), a(3) + t * (b(3) - a(3))}
    End Function

    ''' <summary>
    ''' Cubic Hermite curve through the vertices with tangents (1 - dTension)(P[i+1] - P[i-1]) / 2
    ''' (the end vertices stand in for their missing neighbours): dTension 0 is the Bezier curve
    ''' with control points P[i] ± tangent / 3, dTension 1 the straight segments. iSteps points per
    ''' segment.
    ''' </summary>
    Friend Function SmoothBZCardinal(ByVal pts As List(Of Double()), ByVal iSteps As Integer, ByVal dTension As Double) As List(Of Double())
        If pts.Count < 3 Then Return pts
        Dim n As Integer = pts.Count
        Dim tangents As New List(Of Double())
        For i As Integer = 0 To n - 1
            Dim a As Double() = pts(Math.Max(0, i - 1)), b As Double() = pts(Math.Min(n - 1, i + 1))
            Dim m(3) As Double
            For k As Integer = 0 To 3
                m(k) = (1 - dTension) * (b(k) - a(k)) / 2
            Next
            tangents.Add(m)
        Next
        Dim res As New List(Of Double())
        For i As Integer = 0 To n - 2
            For j As Integer = 0 To iSteps - 1
                Dim t As Double = j / iSteps
                Dim h00 As Double = 2 * t ^ 3 - 3 * t ^ 2 + 1, h10 As Double = t ^ 3 - 2 * t ^ 2 + t
                Dim h01 As Double = -2 * t ^ 3 + 3 * t ^ 2, h11 As Double = t ^ 3 - t ^ 2
                Dim p(3) As Double
                For k As Integer = 0 To 3
                    p(k) = h00 * pts(i)(k) + h10 * tangents(i)(k) + h01 * pts(i + 1)(k) + h11 * tangents(i + 1)(k)
                Next
                res.Add(p)
            Next
        Next
        res.Add(pts(n - 1))
        Return res
    End Function

    ''' <summary>
    ''' Clamped uniform B-spline of degree iDegree (at most vertices - 1) with the vertices as
    ''' control points, evaluated by de Boor at iSteps points per input segment; the ends stay.
    ''' </summary>
    Private Function SmoothBZBSpline(ByVal pts As List(Of Double()), ByVal iSteps As Integer, ByVal iDegree As Integer) As List(Of Double())
        If pts.Count < 3 Then Return pts
        Dim n As Integer = pts.Count
        Dim p As Integer = Math.Max(1, Math.Min(iDegree, n - 1))
        Dim knots(n + p) As Double
        For i As Integer = 0 To n + p
            knots(i) = Math.Min(1, Math.Max(0, (i - p) / (n - p)))
        Next
        Dim res As New List(Of Double())
        Dim iCount As Integer = (n - 1) * iSteps
        For s As Integer = 0 To iCount - 1
            Dim u As Double = s / iCount
            Dim k As Integer = p
            While k < n - 1 AndAlso u >= knots(k + 1)
                k += 1
            End While
            Dim d As New List(Of Double())
            For j As Integer = 0 To p
                d.Add(CType(pts(k - p + j).Clone(), Double()))
            Next
            For r As Integer = 1 To p
                For j As Integer = p To r Step -1
                    Dim i As Integer = k - p + j
                    Dim a As Double = (u - knots(i)) / (knots(i + p + 1 - r) - knots(i))
                    d(j) = SmoothBZLerp(d(j - 1), d(j), a)
                Next
            Next
            res.Add(d(p))
        Next
        res.Add(pts(n - 1))
        Return res
    End Function

End Module
End Namespace
