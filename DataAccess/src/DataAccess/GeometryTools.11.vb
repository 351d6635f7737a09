Option Strict On

Imports OSGeo.OGR

' Workers of GeometryTools that the entry points of AlneRix/CYVOVOOutRun.11.vb call.

Namespace DataAccess
Partial Module GeometryTools

    ''' <summary>
    ''' Writes the largest circle inside each polygon, with the polygon's attributes: centred on
    ''' its deepest point, radius the distance from there to the boundary.
    ''' </summary>
    Public Function ogrCreateDataSetMaxInscribedCircles(ByVal inDs As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Return WriteShapePerFeature(inDs, sOutFName, wkbGeometryType.wkbPolygon,
            Function(g)
                Dim c As Double() = InscribedCircleOf(g)
                Return If(c Is Nothing, Nothing, CirclePolygon(c(0), c(1), c(2)))
            End Function)
    End Function

    ''' <summary>
    ''' Writes the point of each polygon farthest from its boundary (the centre of its largest
    ''' inscribed circle), with the polygon's attributes.
    ''' </summary>
    Public Function ogrCreateDataSetDeepestPoints(ByVal inDs As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Return WriteShapePerFeature(inDs, sOutFName, wkbGeometryType.wkbPoint,
            Function(g)
                Dim c As Double() = InscribedCircleOf(g)
                If c Is Nothing Then Return Nothing
                Dim p As New Geometry(wkbGeometryType.wkbPoint)
                p.AddPoint_2D(c(0), c(1))
                Return p
            End Function)
    End Function

    ''' <summary>
    ''' Writes one derived polygon per feature, with the feature's attributes: "ShpArea(Sq Units)"
    ''' a circle of the polygon's area centred on its centroid; "Envelope" the bounding box grown by
    ''' dExpandDistance on every side; "Circle" the smallest enclosing circle; "ConvexPolygon" the
    ''' convex hull; "Rectangle" the smallest enclosing rectangle of any orientation, smallest by
    ''' sAlign: "NONE" its length (longer side), "X" its width (shorter side), "XY" its area.
    ''' Features whose shape is empty (no area, a single point) are left out. Nothing for another type.
    ''' </summary>
    Public Function ogrCreateDataSetByType(ByVal inDs As DatasetHandle, ByVal sOutFName As String,
                                           ByVal sType As String, ByVal sAlign As String,
                                           ByVal dExpandDistance As Double) As DatasetHandle
        Dim oMake As Func(Of Geometry, Geometry)
        Select Case sType
            Case "ShpArea(Sq Units)"
                oMake = Function(g)
                            Using c As Geometry = g.Centroid()
                                Return CirclePolygon(c.GetX(0), c.GetY(0), Math.Sqrt(g.Area() / Math.PI))
                            End Using
                        End Function
            Case "Envelope"
                oMake = Function(g)
                            Dim e As New OSGeo.OGR.Envelope()
                            g.GetEnvelope(e)
                            Dim d As Double = dExpandDistance
                            Dim u As Double() = {e.MinX - d, e.MaxX + d, e.MaxX + d, e.MinX - d}
                            Dim v As Double() = {e.MinY - d, e.MinY - d, e.MaxY + d, e.MaxY + d}
                            Return RingPolygon(u, v, 0)
                        End Function
            Case "Circle"
                oMake = Function(g)
                            Dim c As Double() = BoundingCircleOf(HullPointsOf(g))
                            Return CirclePolygon(c(0), c(1), c(2))
                        End Function
            Case "ConvexPolygon"
                oMake = Function(g)
                            Dim h As Geometry = g.ConvexHull()
                            If h.Area() > 0 Then Return h
                            h.Dispose()
                            Return Nothing
                        End Function
            Case "Rectangle"
                oMake = Function(g) BoundingRectangleOf(HullPointsOf(g), sAlign)
            Case Else
                Return Nothing
        End Select
        Return WriteShapePerFeature(inDs, sOutFName, wkbGeometryType.wkbPolygon, oMake)
    End Function

    ''' <summary>
    ''' Creates the output (the input's SRS and fields) and writes, for each feature with a
    ''' geometry, the 2D shape oMake builds from it, with the feature's attributes.
    ''' </summary>
    Private Function WriteShapePerFeature(ByVal inDs As DatasetHandle, ByVal sOutFName As String, ByVal eType As wkbGeometryType,
                                          ByVal oMake As Func(Of Geometry, Geometry)) As DatasetHandle
        Return GeometryConverter.ConvertEachFeatureByRecord(inDs, sOutFName, eType,
            Function(f)
                Dim g As Geometry = f.GetGeometryRef()
                Dim oShape As Geometry = If(g.IsEmpty(), Nothing, oMake(g))
                If oShape IsNot Nothing AndAlso Not oShape.IsEmpty() Then
                    oShape.FlattenTo2D()
                    Return {oShape}
                End If
                If oShape IsNot Nothing Then oShape.Dispose()
                Return New Geometry() {}
            End Function)
    End Function

    ''' <summary>
    ''' A circle polygon (OGR's point buffer); empty for a radius of 0.
    ''' </summary>
    Private Function CirclePolygon(ByVal x As Double, ByVal y As Double, ByVal r As Double) As Geometry
        Using p As New Geometry(wkbGeometryType.wkbPoint)
            p.AddPoint_2D(x, y)
            Return p.Buffer(r, 30)
        End Using
    End Function

    ''' <summary>
    ''' The polygon with corners (u(i), v(i)) turned by the angle a about the origin.
    ''' </summary>
    Private Function RingPolygon(ByVal u As Double(), ByVal v As Double(), ByVal a As Double) As Geometry
        Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
        For i As Integer = 0 To u.Length
            Dim k As Integer = i Mod u.Length
            oRing.AddPoint_2D(u(k) * Math.Cos(a) - v(k) * Math.Sin(a), u(k) * Math.Sin(a) + v(k) * Math.Cos(a))
        Next
        Dim oPoly As New Geometry(wkbGeometryType.wkbPolygon)
        oPoly.AddGeometryDirectly(oRing)
        Return oPoly
    End Function

    ''' <summary>
    ''' The vertices of the convex hull of g (the last repeats the first when the hull is a polygon).
    ''' </summary>
    Private Function HullPointsOf(ByVal g As Geometry) As List(Of Double())
        Using h As Geometry = g.ConvexHull()
            Return AttributeTransferTool.Vertices(h)
        End Using
    End Function

    ''' <summary>
    ''' The smallest circle holding all the points, {x, y, radius} (Welzl's incremental form).
    ''' </summary>
    Private Function BoundingCircleOf(ByVal p As List(Of Double())) As Double()
        Dim c As Double() = {p(0)(0), p(0)(1), 0}
        For i As Integer = 1 To p.Count - 1
            If InBoundingCircle(c, p(i)) Then Continue For
            c = {p(i)(0), p(i)(1), 0}
            For j As Integer = 0 To i - 1
                If InBoundingCircle(c, p(j)) Then Continue For
                c = {(p(i)(0) + p(j)(0)) / 2, (p(i)(1) + p(j)(1)) / 2, Distance2D(p(i), p(j)) / 2}
                For k As Integer = 0 To j - 1
                    If Not InBoundingCircle(c, p(k)) Then c = CircleThrough(p(i), p(j), p(k))
                Next
            Next
        Next
        Return c
    End Function

    Private Function InBoundingCircle(ByVal c As Double(), ByVal p As Double()) As Boolean
        Return Distance2D(c, p) <= c(2) * (1 + 0.000000001) + 0.000000001
    End Function

    Private Function Distance2D(ByVal a As Double(), ByVal b As Double()) As Double
        Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2)
    End Function

    ''' <summary>
    ''' The circle through three points; for three points on one line, the circle on the two
    ''' farthest apart.
    ''' </summary>
    Private Function CircleThrough(ByVal a As Double(), ByVal b As Double(), ByVal c As Double()) As Double()
        Dim bx As Double = b(0) - a(0), by As Double = b(1) - a(1), cx As Double = c(0) - a(0), cy As Double = c(1) - a(1)
        Dim d As Double = 2 * (bx * cy - by * cx)
        If d = 0 Then
            Dim oPairs = {({a, b}), ({a, c}), ({b, c})}
            Dim q As Double()() = oPairs.OrderByDescending(Function(pq) Distance2D(pq(0), pq(1))).First()
            Return {(q(0)(0) + q(1)(0)) / 2, (q(0)(1) + q(1)(1)) / 2, Distance2D(q(0), q(1)) / 2}
        End If
        Dim ux As Double = (cy * (bx * bx + by * by) - by * (cx * cx + cy * cy)) / d
        Dim uy As Double = (bx * (cx * cx + cy * cy) - cx * (bx * bx + by * by)) / d
        Return {a(0) + ux, a(1) + uy, Math.Sqrt(ux * ux + uy * uy)}
    End Function

    ''' <summary>
    ''' The smallest rectangle around the hull points by sAlign ("XY" area, "X" shorter side,
    ''' otherwise longer side). Area and width are smallest with a side along a hull edge; the
    ''' longer side is smallest there or where both sides are equal, found between two edge
    ''' directions (where the side lengths are single sine curves) by halving. Nothing for a point.
    ''' </summary>
    Private Function BoundingRectangleOf(ByVal p As List(Of Double()), ByVal sAlign As String) As Geometry
        Dim oAngles As New List(Of Double)
        For i As Integer = 1 To p.Count - 1
            If p(i)(0) <> p(i - 1)(0) OrElse p(i)(1) <> p(i - 1)(1) Then
                Dim a As Double = Math.Atan2(p(i)(1) - p(i - 1)(1), p(i)(0) - p(i - 1)(0))
                oAngles.Add(a - Math.Floor(a / (Math.PI / 2)) * (Math.PI / 2))
            End If
        Next
        If oAngles.Count = 0 Then Return Nothing
        oAngles.Sort()
        Dim bLength As Boolean = sAlign <> "X" AndAlso sAlign <> "XY"
        If bLength Then
            oAngles.Add(oAngles(0) + Math.PI / 2)
            For i As Integer = 0 To oAngles.Count - 2
                Dim a0 As Double = oAngles(i), a1 As Double = oAngles(i + 1)
                Dim s0 As Double = RectangleSideDifference(p, a0), s1 As Double = RectangleSideDifference(p, a1)
                If Math.Sign(s0) * Math.Sign(s1) >= 0 Then Continue For
                For k As Integer = 1 To 60
                    Dim m As Double = (a0 + a1) / 2
                    If Math.Sign(RectangleSideDifference(p, m)) = Math.Sign(s0) Then a0 = m Else a1 = m
                Next
                oAngles.Add((a0 + a1) / 2)
            Next
        End If
        Dim dBest As Double = Double.MaxValue, aBest As Double = 0
        For Each a As Double In oAngles
            Dim w As Double = 0, h As Double = 0
            RectangleExtent(p, a, w, h)
            Dim dScore As Double = If(sAlign = "XY", w * h, If(sAlign = "X", Math.Min(w, h), Math.Max(w, h)))
            If dScore < dBest Then
                dBest = dScore
                aBest = a
            End If
        Next
        Dim e As Double() = RectangleExtent(p, aBest, 0, 0)
        Return RingPolygon({e(0), e(1), e(1), e(0)}, {e(2), e(2), e(3), e(3)}, aBest)
    End Function

    ''' <summary>
    ''' Width minus height of the points' extent in axes turned by the angle a.
    ''' </summary>
    Private Function RectangleSideDifference(ByVal p As List(Of Double()), ByVal a As Double) As Double
        Dim w As Double = 0, h As Double = 0
        RectangleExtent(p, a, w, h)
        Return w - h
    End Function

    ''' <summary>
    ''' The points' extent {minU, maxU, minV, maxV} in axes turned by the angle a; its width and
    ''' height in w and h.
    ''' </summary>
    Private Function RectangleExtent(ByVal p As List(Of Double()), ByVal a As Double, ByRef w As Double, ByRef h As Double) As Double()
        Dim e As Double() = FeatureGenerator.TurnedBox(p, a)
        w = e(1) - e(0)
        h = e(3) - e(2)
        Return e
    End Function

    ''' <summary>
    ''' The largest circle inside a polygon or multipolygon, {x, y, radius}: the best of a
    ''' search over square cells, each split while it may hold a point deeper than the best found
    ''' by more than a ten-thousandth of the polygon's extent (cells ordered by that bound).
    ''' Nothing for a geometry without area.
    ''' </summary>
    Friend Function InscribedCircleOf(ByVal g As Geometry) As Double()
        Dim oRings As New List(Of Double()())
        CollectInscribedRings(g, oRings)
        Dim e As New OSGeo.OGR.Envelope()
        g.GetEnvelope(e)
        Dim dCell As Double = Math.Min(e.MaxX - e.MinX, e.MaxY - e.MinY)
        If oRings.Count = 0 OrElse dCell <= 0 OrElse g.Area() <= 0 Then Return Nothing
        Dim dPrecision As Double = Math.Max(e.MaxX - e.MinX, e.MaxY - e.MinY) / 10000
        ' A cell is {x, y, half side, depth of its centre}; the heap pops the largest bound first.
        Dim oCells As New MinHeap(Of Double())()
        Dim oAdd As Action(Of Double, Double, Double) =
            Sub(x, y, dHalf)
                Dim c As Double() = {x, y, dHalf, DepthInRings(x, y, oRings)}
                oCells.Push(-(c(3) + dHalf * Math.Sqrt(2)), c)
            End Sub
        Dim x0 As Double = e.MinX
        While x0 < e.MaxX
            Dim y0 As Double = e.MinY
            While y0 < e.MaxY
                oAdd(x0 + dCell / 2, y0 + dCell / 2, dCell / 2)
                y0 += dCell
            End While
            x0 += dCell
        End While
        Dim oBest As Double()
        Using c As Geometry = g.Centroid()
            oBest = {c.GetX(0), c.GetY(0), 0, DepthInRings(c.GetX(0), c.GetY(0), oRings)}
        End Using
        While oCells.Count > 0
            Dim c As Double() = oCells.Top
            Dim dBound As Double = -oCells.TopPriority
            oCells.Pop()
            If c(3) > oBest(3) Then oBest = c
            If dBound - oBest(3) <= dPrecision Then Continue While
            Dim q As Double = c(2) / 2
            oAdd(c(0) - q, c(1) - q, q)
            oAdd(c(0) + q, c(1) - q, q)
            oAdd(c(0) - q, c(1) + q, q)
            oAdd(c(0) + q, c(1) + q, q)
        End While
        Return {oBest(0), oBest(1), oBest(3)}
    End Function

    ''' <summary>
    ''' The rings of a polygon or of every polygon of a collection, each as its x, y pairs.
    ''' </summary>
    Private Sub CollectInscribedRings(ByVal g As Geometry, ByVal oRings As List(Of Double()()))
        If g.GetGeometryCount() = 0 Then
            Dim r As List(Of Double()) = AttributeTransferTool.Vertices(g)
            If r.Count > 1 Then oRings.Add(r.ToArray())
            Return
        End If
        For i As Integer = 0 To g.GetGeometryCount() - 1
            CollectInscribedRings(g.GetGeometryRef(i), oRings)
        Next
    End Sub

    ''' <summary>
    ''' The distance from (x, y) to the nearest ring edge, negative outside (inside by the
    ''' even-odd rule over all the rings).
    ''' </summary>
    Private Function DepthInRings(ByVal x As Double, ByVal y As Double, ByVal oRings As List(Of Double()())) As Double
        Dim bInside As Boolean = False
        Dim dMin As Double = Double.MaxValue
        Dim p As Double() = {x, y}
        For Each r As Double()() In oRings
            For i As Integer = 0 To r.Length - 1
                Dim a As Double() = r(i), b As Double() = r((i + r.Length - 1) Mod r.Length)
                If (a(1) > y) <> (b(1) > y) AndAlso x < (b(0) - a(0)) * (y - a(1)) / (b(1) - a(1)) + a(0) Then bInside = Not bInside
                Dim t As Double
                dMin = Math.Min(dMin, DistanceSelectors.SmoothBZSegmentDistance(p, a, b, t))
            Next
        Next
        Return If(bInside, dMin, -dMin)
    End Function

End Module
End Namespace
