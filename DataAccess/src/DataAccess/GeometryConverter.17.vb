Option Strict On

Imports OSGeo.OGR

' Workers of GeometryConverter that the entry points of AlneRix/CYVOVOOutRun.17.vb call.

Namespace DataAccess
Partial Module GeometryConverter

    ''' <summary>
    ''' Copies the features as 3D, every vertex taking its Z from the feature's value of
    ''' sZFieldName, with M added when bM (the input's M, or 0 where it has none); the attributes
    ''' are kept. Nothing when sZFieldName is not a field of the input.
    ''' </summary>
    Public Function ConvertToShapeZ(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sZFieldName As String, ByVal bM As Boolean) As DatasetHandle
        Dim iZ As Integer = pFC.ActiveLayer.FindFieldIndex(If(sZFieldName, ""), 0)
        If iZ < 0 Then Return Nothing
        Dim eOut As wkbGeometryType = Ogr.GT_SetModifier(pFC.ActiveLayer.GetGeomType(), 1, If(bM, 1, 0))
        Return ConvertEachFeatureByRecord(pFC, sOutFName, eOut,
            Function(f)
                Dim g As Geometry = f.GetGeometryRef().Clone()
                g.Set3D(1)
                g.SetMeasured(If(bM, 1, 0))
                ShapeZSetVertices(g, f.GetFieldAsDouble(iZ), bM)
                Return {g}
            End Function)
    End Function

    ''' <summary>
    ''' Sets the Z of every vertex of g (and of its parts) to dZ, keeping X, Y and, when bM, M.
    ''' </summary>
    Private Sub ShapeZSetVertices(ByVal g As Geometry, ByVal dZ As Double, ByVal bM As Boolean)
        If g.GetGeometryCount() = 0 Then
            For i As Integer = 0 To g.GetPointCount() - 1
                If bM Then
                    g.SetPointZM(i, g.GetX(i), g.GetY(i), dZ, g.GetM(i))
                Else
                    g.SetPoint(i, g.GetX(i), g.GetY(i), dZ)
                End If
            Next
        Else
            For k As Integer = 0 To g.GetGeometryCount() - 1
                ShapeZSetVertices(g.GetGeometryRef(k), dZ, bM)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the points as points with Z and M: Z from sZFieldName and M from sMFieldName, or,
    ''' where a name is "", the point's own Z or M (0 when it has none). The entry passes "" as
    ''' sOption, which selects nothing else. Nothing when a named field is not a field of the input.
    ''' </summary>
    Public Function ConvertPointsToZM(ByVal pFC As DatasetHandle, ByVal sOutFName As String, ByVal sOption As String,
                                      ByVal sZFieldName As String, ByVal sMFieldName As String) As DatasetHandle
        Dim lyr As Layer = pFC.ActiveLayer
        Dim iZ As Integer = If(String.IsNullOrEmpty(sZFieldName), -1, lyr.FindFieldIndex(sZFieldName, 0))
        Dim iM As Integer = If(String.IsNullOrEmpty(sMFieldName), -1, lyr.FindFieldIndex(sMFieldName, 0))
        If (iZ < 0 AndAlso Not String.IsNullOrEmpty(sZFieldName)) OrElse (iM < 0 AndAlso Not String.IsNullOrEmpty(sMFieldName)) Then Return Nothing
        Return ConvertEachFeatureByRecord(pFC, sOutFName, wkbGeometryType.wkbPointZM,
            Function(f)
                Dim p As Geometry = f.GetGeometryRef()
                Dim g As New Geometry(wkbGeometryType.wkbPointZM)
                g.AddPointZM(p.GetX(0), p.GetY(0), If(iZ >= 0, f.GetFieldAsDouble(iZ), p.GetZ(0)), If(iM >= 0, f.GetFieldAsDouble(iM), p.GetM(0)))
                Return {g}
            End Function)
    End Function

    ''' <summary>
    ''' Writes each polygon's rings (outer and inner, of every part) as one polyline, a multipart
    ''' one when there are several rings, with the polygon's attributes. Z and M are kept when
    ''' asked and the input has them.
    ''' </summary>
    Public Function ConvertPolygonsToPolylines(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                               ByVal bKeepZ As Boolean, ByVal bKeepM As Boolean) As DatasetHandle
        Return ConvertEachFeature(pFC, sOutFName, wkbGeometryType.wkbLineString, bKeepZ, bKeepM,
            Function(g, bZ, bM)
                Dim lines As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbMultiLineString, bZ, bM)
                For Each ring As Tuple(Of Geometry, Boolean) In PolygonsToPointsRings(g)
                    Dim line As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbLineString, bZ, bM)
                    For i As Integer = 0 To ring.Item1.GetPointCount() - 1
                        AddVertexKeepingZM(line, ring.Item1, i, bZ, bM)
                    Next
                    lines.AddGeometry(line)
                Next
                If lines.GetGeometryCount() = 0 Then Return New List(Of Geometry)
                If lines.GetGeometryCount() = 1 Then Return New List(Of Geometry) From {lines.GetGeometryRef(0).Clone()}
                Return New List(Of Geometry) From {lines}
            End Function)
    End Function

    ''' <summary>
    ''' Writes, with the polygon's attributes, its centroid ("Centroids"), or a point at each vertex
    ''' of its outer rings ("Exterior Vertices"), its inner rings ("Interior Vertices") or all rings
    ''' ("All Vertices"); options compared without case, as the entry checks them. A ring's closing
    ''' vertex is not repeated. bPosition adds the field POSITION: the vertex's number in its polygon,
    ''' from 1, counting the rings in order (not set for centroids). bRemoveDuplicates writes a point
    ''' only when no point was written at the same place before. Z and M of the vertices are kept
    ''' when asked and the input has them; centroids are plane points. sProcLogPath and
    ''' sResultFileName (the entry passes "\PolygonsToPoints.etp" and "\ProcessInfo.xml") name no
    ''' output of this worker. Nothing for another option.
    ''' </summary>
    Public Function ConvertPolygonsToPoints(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                            ByVal sOption As String, ByVal bRemoveDuplicates As Boolean,
                                            ByVal sProcLogPath As String, ByVal sResultFileName As String,
                                            ByVal bPosition As Boolean, ByVal bKeepZ As Boolean,
                                            ByVal bKeepM As Boolean) As DatasetHandle
        Dim sOpt As String = If(sOption, "").ToUpperInvariant()
        Dim bCentroids As Boolean = sOpt = "CENTROIDS"
        Dim bExterior As Boolean = sOpt = "EXTERIOR VERTICES" OrElse sOpt = "ALL VERTICES"
        Dim bInterior As Boolean = sOpt = "INTERIOR VERTICES" OrElse sOpt = "ALL VERTICES"
        If Not (bCentroids OrElse bExterior OrElse bInterior) Then Return Nothing
        Dim lyr As Layer = pFC.ActiveLayer
        Dim bZ As Boolean = bKeepZ AndAlso Not bCentroids AndAlso Ogr.GT_HasZ(lyr.GetGeomType()) <> 0
        Dim bM As Boolean = bKeepM AndAlso Not bCentroids AndAlso Ogr.GT_HasM(lyr.GetGeomType()) <> 0
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, Ogr.GT_SetModifier(wkbGeometryType.wkbPoint, If(bZ, 1, 0), If(bM, 1, 0)), lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pFC)
        Dim iPosition As Integer = If(bPosition, PolylinesToPointsField(hOut, "POSITION", FieldType.OFTInteger), -1)
        Dim written As New HashSet(Of Tuple(Of Double, Double, Double))

        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            ' (point, its vertex number or 0)
            Dim places As New List(Of Tuple(Of Geometry, Integer))
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                If bCentroids Then
                    places.Add(Tuple.Create(g.Centroid(), 0))
                Else
                    Dim iVertex As Integer = 0
                    For Each ring As Tuple(Of Geometry, Boolean) In PolygonsToPointsRings(g)
                        Dim r As Geometry = ring.Item1
                        Dim n As Integer = r.GetPointCount()
                        If n > 1 AndAlso r.GetX(0) = r.GetX(n - 1) AndAlso r.GetY(0) = r.GetY(n - 1) Then n -= 1
                        For i As Integer = 0 To n - 1
                            iVertex += 1
                            If If(ring.Item2, Not bExterior, Not bInterior) Then Continue For
                            Dim pt As Geometry = NewGeometryKeepingZM(wkbGeometryType.wkbPoint, bZ, bM)
                            AddVertexKeepingZM(pt, r, i, bZ, bM)
                            places.Add(Tuple.Create(pt, iVertex))
                        Next
                    Next
                End If
            End If
            For Each place As Tuple(Of Geometry, Integer) In places
                Dim pt As Geometry = place.Item1
                If bRemoveDuplicates AndAlso Not written.Add(Tuple.Create(pt.GetX(0), pt.GetY(0), If(bZ, pt.GetZ(0), 0))) Then Continue For
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    DatasetHandle.CopyAttributes(f, o)
                    o.SetGeometry(pt)
                    If iPosition >= 0 AndAlso place.Item2 > 0 Then o.SetField(iPosition, place.Item2)
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            Next
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        Return hOut
    End Function

    ''' <summary>
    ''' The rings of a polygon or multipolygon in stored order, each with True for an outer ring.
    ''' </summary>
    Private Function PolygonsToPointsRings(ByVal g As Geometry) As List(Of Tuple(Of Geometry, Boolean))
        Dim rings As New List(Of Tuple(Of Geometry, Boolean))
        Dim polygons As New List(Of Geometry)
        If Ogr.GT_Flatten(g.GetGeometryType()) = wkbGeometryType.wkbPolygon Then
            polygons.Add(g)
        Else
            For k As Integer = 0 To g.GetGeometryCount() - 1
                polygons.Add(g.GetGeometryRef(k))
            Next
        End If
        For Each p As Geometry In polygons
            For k As Integer = 0 To p.GetGeometryCount() - 1
                rings.Add(Tuple.Create(p.GetGeometryRef(k), k = 0))
            Next
        Next
        Return rings
    End Function

    ''' <summary>
    ''' Builds a polygon, with the line's attributes, from each polyline (each part of a multipart
    ''' one) that is closed, its first and last vertex at the same place. bUsePolylineChains first
    ''' joins the open lines end to end where their end vertices are at the same place, and a chain
    ''' takes the attributes of its first line. bForceClosure also closes a line or chain whose ends
    ''' lie at most dTol apart. A ring of fewer than three distinct vertices gives no polygon.
    ''' </summary>
    Public Function ConvertPolylinesToPolygons(ByVal pFC As DatasetHandle, ByVal sOutFName As String,
                                               ByVal bUsePolylineChains As Boolean, ByVal bForceClosure As Boolean,
                                               ByVal dTol As Double) As DatasetHandle
        Dim lyr As Layer = pFC.ActiveLayer
        Dim features As New List(Of Feature)
        ' (vertices as {x, y}, index of its feature)
        Dim pieces As New List(Of Tuple(Of List(Of Double()), Integer))
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            features.Add(f)
            For Each part As Geometry In LineParts(f.GetGeometryRef())
                Dim pts As New List(Of Double())
                For i As Integer = 0 To part.GetPointCount() - 1
                    pts.Add(New Double() {part.GetX(i), part.GetY(i)})
                Next
                If pts.Count > 0 Then pieces.Add(Tuple.Create(pts, features.Count - 1))
            Next
            f = lyr.GetNextFeature()
        End While
        If bUsePolylineChains Then pieces = PolylinesToPolygonsChains(pieces)

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, lyr.GetSpatialRef())
        If hOut IsNot Nothing Then
            hOut.CopyFields(pFC)
            For Each piece As Tuple(Of List(Of Double()), Integer) In pieces
                Dim pts As List(Of Double()) = piece.Item1
                Dim a As Double() = pts(0), b As Double() = pts(pts.Count - 1)
                Dim bClosed As Boolean = a(0) = b(0) AndAlso a(1) = b(1)
                If Not bClosed AndAlso Not (bForceClosure AndAlso Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2) <= dTol) Then Continue For
                Dim ring As New Geometry(wkbGeometryType.wkbLinearRing)
                For Each p As Double() In pts
                    ring.AddPoint_2D(p(0), p(1))
                Next
                If Not bClosed Then ring.AddPoint_2D(a(0), a(1))
                If ring.GetPointCount() < 4 Then Continue For
                Dim poly As New Geometry(wkbGeometryType.wkbPolygon)
                poly.AddGeometry(ring)
                FeatureGenerator.WriteGeneratedFeature(hOut, poly, features(piece.Item2))
            Next
        End If
        For Each f In features
            f.Dispose()
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Joins the open pieces end to end, where an end vertex of one is at the same place as an end
    ''' vertex of the other (reversing a piece where needed), until a chain closes or nothing more
    ''' meets its ends. Closed pieces stay as they are. A chain keeps the feature of its first piece.
    ''' </summary>
    Private Function PolylinesToPolygonsChains(ByVal pieces As List(Of Tuple(Of List(Of Double()), Integer))) As List(Of Tuple(Of List(Of Double()), Integer))
        Dim same As Func(Of Double(), Double(), Boolean) = Function(p, q) p(0) = q(0) AndAlso p(1) = q(1)
        Dim isClosed As Func(Of List(Of Double()), Boolean) = Function(pts) pts.Count > 1 AndAlso same(pts(0), pts(pts.Count - 1))
        Dim chains As New List(Of Tuple(Of List(Of Double()), Integer))
        Dim used(pieces.Count - 1) As Boolean
        For i As Integer = 0 To pieces.Count - 1
            If used(i) Then Continue For
            used(i) = True
            Dim chain As New List(Of Double())(pieces(i).Item1)
            Dim bJoined As Boolean = Not isClosed(chain)
            While bJoined AndAlso Not isClosed(chain)
                bJoined = False
                For j As Integer = 0 To pieces.Count - 1
                    Dim pts As List(Of Double()) = pieces(j).Item1
                    If used(j) OrElse isClosed(pts) Then Continue For
                    Dim other As New List(Of Double())(pts)
                    If same(other(other.Count - 1), chain(chain.Count - 1)) OrElse same(other(0), chain(0)) Then other.Reverse()
                    If same(other(0), chain(chain.Count - 1)) Then
                        chain.AddRange(other.Skip(1))
                    ElseIf same(other(other.Count - 1), chain(0)) Then
                        chain.InsertRange(0, other.Take(other.Count - 1))
                    Else
                        Continue For
                    End If
                    used(j) = True
                    bJoined = True
                    Exit For
                Next
            End While
            chains.Add(Tuple.Create(chain, pieces(i).Item2))
        Next
        Return chains
    End Function

    ''' <summary>
    ''' Writes for each input feature with a geometry the geometries convert makes of it (none, one
    ''' or more; each released once written), with the feature's attributes, to a new output of the
    ''' type eOut in the input's spatial reference. Nothing when the output cannot be made.
    ''' </summary>
    Friend Function ConvertEachFeatureByRecord(ByVal pFC As DatasetHandle, ByVal sOutFName As String, ByVal eOut As wkbGeometryType,
                                               ByVal convert As Func(Of Feature, IEnumerable(Of Geometry))) As DatasetHandle
        Dim lyr As Layer = pFC.ActiveLayer
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eOut, lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pFC)
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing Then
                For Each g As Geometry In convert(f)
                    FeatureGenerator.WriteGeneratedFeature(hOut, g, f)
                    g.Dispose()
                Next
            End If
            f.Dispose()
            f = lyr.GetNextFeature()
        End While
        Return hOut
    End Function

End Module
End Namespace
