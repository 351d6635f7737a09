Option Strict On

Imports OSGeo.OGR
Imports MelroDor

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ' The snap polygons wizard's words: sSnapWhat "Vertex" snaps to the nearest reference vertex,
    ' "Edge" to the nearest point of a reference edge, "EdgeInsert" as "Edge" and puts reference
    ' vertices near an edge into it; sSnapToWhat "Vertex" (offered for line references) keeps the
    ' snapping to the reference vertices, "OVER" leaves it to sSnapWhat.
    Private Const SnapPolygonsToVertex As String = "Vertex"
    Private Const SnapPolygonsEdgeInsert As String = "EdgeInsert"

    ''' <summary>
    ''' Smooths every ring of the polygons as a closed curve, by sTypeName: cGeomSmoothedBySpline a
    ''' periodic uniform B-spline of degree iShapeParameter (the freedom) with the vertices as
    ''' control points, cGeomSmoothedByTension a cubic curve through the vertices under tension
    ''' iShapeParameter (1..100: 100 follows the straight edges), any other (the Bezier entry's type
    ''' name) the Bezier curve through the vertices (tangents from the neighbours). Each edge gives
    ''' iSmoothness curve points. dDensify above 0 densifies the rings first, dGeneralize above 0
    ''' generalizes the result (topology kept). Attributes are kept.
    ''' </summary>
    Public Function bSmoothPolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String, ByVal sTypeName As String,
                                    ByVal iSmoothness As Integer, ByVal iShapeParameter As Integer,
                                    ByVal dDensify As Double, ByVal dGeneralize As Double) As DatasetHandle
        Return StateCopyModule.CopyWithGeometryChange(pDS, sOutFName, pDS.ActiveLayer.GetGeomType(), pDS.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Using gIn As Geometry = g.Clone()
                    If dDensify > 0 Then gIn.Segmentize(dDensify)
                    Dim gOut As Geometry = PolygonRingsMap(gIn,
                        Function(pts As List(Of Double())) As List(Of Double())
                            If pts.Count < 4 Then Return pts
                            Select Case sTypeName
                                Case cGeomSmoothedBySpline
                                    Return SmoothRingBSpline(pts, iSmoothness, iShapeParameter)
                                Case cGeomSmoothedByTension
                                    Return SmoothRingCardinal(pts, iSmoothness, iShapeParameter / 100.0)
                                Case Else
                                    Return SmoothRingCardinal(pts, iSmoothness, 0)
                            End Select
                        End Function)
                    If dGeneralize <= 0 Then Return gOut
                    Using gOut
                        Return gOut.SimplifyPreserveTopology(dGeneralize)
                    End Using
                End Using
            End Function)
    End Function

    ''' <summary>
    ''' Moves the polygons' vertices to the nearest reference vertex, or point of a reference edge,
    ''' within dSnapTol (see SnapPolygonsToVertex); with "EdgeInsert" the reference vertices that
    ''' lie within dSnapTol of a ring's edge are first put into it. With bSnapToZ a moved vertex
    ''' takes the reference's Z (when it has Z). The reference is read in the input's spatial
    ''' reference. A ring left with fewer than three corners is dropped, and a polygon whose outer
    ''' ring is. Attributes are kept.
    ''' </summary>
    Public Function bSnapPolygons(ByVal pDS As DatasetHandle, ByVal pRefDs As DatasetHandle,
                                  ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapWhat As String,
                                  ByVal sSnapToWhat As String, ByVal bSnapToZ As Boolean) As DatasetHandle
        Dim oIn As Layer = pDS.ActiveLayer
        Dim oRefs As New ReferenceParts(pRefDs, LinePartTools.Transformation(pRefDs.ActiveLayer.GetSpatialRef(), oIn.GetSpatialRef()), False)
        Dim bRefZ As Boolean = bSnapToZ AndAlso oRefs.HasZ
        Dim sWhat As String = Trim(sSnapWhat)
        Dim bToEdges As Boolean = Not String.Equals(sWhat, SnapPolygonsToVertex, StringComparison.OrdinalIgnoreCase) AndAlso
                                  Not String.Equals(Trim(sSnapToWhat), SnapPolygonsToVertex, StringComparison.OrdinalIgnoreCase)
        Dim bInsert As Boolean = String.Equals(sWhat, SnapPolygonsEdgeInsert, StringComparison.OrdinalIgnoreCase)
        Dim eType As wkbGeometryType = oIn.GetGeomType()
        If bRefZ Then eType = CType(CInt(eType) Or Ogr.wkb25DBit, wkbGeometryType)
        Return StateCopyModule.CopyWithGeometryChange(pDS, sOutFName, eType, pDS.ActiveLayer.GetSpatialRef(),
            Function(g As Geometry) As Geometry
                Using gIn As Geometry = g.Clone()
                    If bRefZ Then gIn.Set3D(1)
                    Return PolygonRingsMap(gIn,
                        Function(pts As List(Of Double())) As List(Of Double())
                            Dim p As List(Of LinePartTools.Pt) = pts.Select(Function(v) New LinePartTools.Pt(v(0), v(1), v(2))).ToList()
                            If bInsert Then p = oRefs.InsertNearVertices(p, dSnapTol, bRefZ)
                            Dim oSnapped As New List(Of LinePartTools.Pt)
                            For Each v As LinePartTools.Pt In p
                                Dim q As LinePartTools.Pt
                                If oRefs.Nearest(v, dSnapTol, bToEdges, q) Then v = New LinePartTools.Pt(q.X, q.Y, If(bRefZ, q.Z, v.Z))
                                LinePartTools.AddDistinct(oSnapped, v)
                            Next
                            Return oSnapped.Select(Function(v) New Double() {v.X, v.Y, v.Z, 0}).ToList()
                        End Function)
                End Using
            End Function)
    End Function

    ''' <summary>
    ''' Cuts every polygon by the reference lines that cross it (in the input's spatial reference):
    ''' each piece into which the lines divide the polygon is written with the polygon's attributes;
    ''' a polygon the lines do not divide is written as it is. Lines ending inside a polygon do not
    ''' cut it.
    ''' </summary>
    Public Function bPartitionPolygons(ByVal pDS As DatasetHandle, ByVal pRefDs As DatasetHandle,
                                       ByVal sOutFName As String) As DatasetHandle
        Dim oRefLayer As Layer = pRefDs.ActiveLayer
        Dim ct As OSGeo.OSR.CoordinateTransformation = LinePartTools.Transformation(oRefLayer.GetSpatialRef(), pDS.ActiveLayer.GetSpatialRef())
        Dim oLines As New List(Of Geometry)
        oRefLayer.ResetReading()
        Dim f As Feature = oRefLayer.GetNextFeature()
        While f IsNot Nothing
            If f.GetGeometryRef() IsNot Nothing AndAlso Not f.GetGeometryRef().IsEmpty() Then
                Dim l As Geometry = f.GetGeometryRef().Clone()
                If ct IsNot Nothing Then l.Transform(ct)
                l.FlattenTo2D()
                oLines.Add(l)
            End If
            f.Dispose()
            f = oRefLayer.GetNextFeature()
        End While
        Return PolygonPiecesCopy(pDS, sOutFName,
            Function(g As Geometry) As List(Of Geometry)
                Dim oCut As New Geometry(wkbGeometryType.wkbMultiLineString)
                For Each l As Geometry In oLines
                    If Not l.Intersects(g) Then Continue For
                    If l.GetGeometryCount() = 0 Then oCut.AddGeometry(l)
                    For i As Integer = 0 To l.GetGeometryCount() - 1
                        oCut.AddGeometry(l.GetGeometryRef(i))
                    Next
                Next
                If oCut.GetGeometryCount() = 0 Then Return New List(Of Geometry) From {g.Clone()}
                Dim pieces As New List(Of Geometry)
                ' The union nodes the outline and the lines; the faces inside the polygon are its pieces.
                Using oOutline As Geometry = g.Boundary(), oNoded As Geometry = oOutline.Union(oCut), oFaces As Geometry = oNoded.Polygonize()
                    For i As Integer = 0 To oFaces.GetGeometryCount() - 1
                        Dim oFace As Geometry = oFaces.GetGeometryRef(i)
                        Using oInside As Geometry = oFace.PointOnSurface()
                            If oInside.Within(g) Then pieces.Add(oFace.Clone())
                        End Using
                    Next
                End Using
                oCut.Dispose()
                Return pieces
            End Function)
    End Function

    ''' <summary>
    ''' Writes, for every input feature, each geometry fnPieces makes of its geometry as a feature
    ''' with the input's attributes, into a new output of the input's geometry type and spatial
    ''' reference (features with no geometry are not written).
    ''' </summary>
    Friend Function PolygonPiecesCopy(ByVal pDS As DatasetHandle, ByVal sOutFName As String,
                                      ByVal fnPieces As Func(Of Geometry, List(Of Geometry))) As DatasetHandle
        Return GeometryConverter.ConvertEachFeatureByRecord(pDS, sOutFName, pDS.ActiveLayer.GetGeomType(),
            Function(f) If(f.GetGeometryRef().IsEmpty(), New List(Of Geometry), fnPieces(f.GetGeometryRef())))
    End Function

    ''' <summary>
    ''' The polygon or multipolygon g with every ring's vertices {x, y, z, m} (closed) mapped by
    ''' fnRing, Z and M as g has them. A ring left with fewer than four vertices is dropped, and a
    ''' polygon whose outer ring is dropped.
    ''' </summary>
    Private Function PolygonRingsMap(ByVal g As Geometry, ByVal fnRing As Func(Of List(Of Double()), List(Of Double()))) As Geometry
        Dim bMulti As Boolean = Ogr.GT_Flatten(g.GetGeometryType()) = wkbGeometryType.wkbMultiPolygon
        Dim gOut As New Geometry(If(bMulti, wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbPolygon))
        For iPoly As Integer = 0 To If(bMulti, g.GetGeometryCount() - 1, 0)
            Dim gPoly As Geometry = If(bMulti, g.GetGeometryRef(iPoly), g)
            Dim gNew As Geometry = If(bMulti, New Geometry(wkbGeometryType.wkbPolygon), gOut)
            For iRing As Integer = 0 To gPoly.GetGeometryCount() - 1
                Dim pts As List(Of Double()) = fnRing(SmoothBZParts(gPoly.GetGeometryRef(iRing))(0))
                If pts.Count < 4 Then
                    If iRing = 0 Then Exit For
                    Continue For
                End If
                Dim r As New Geometry(wkbGeometryType.wkbLinearRing)
                For Each p As Double() In pts
                    r.AddPointZM(p(0), p(1), p(2), p(3))
                Next
                r.Set3D(g.Is3D())
                r.SetMeasured(g.IsMeasured())
                gNew.AddGeometryDirectly(r)
            Next
            If bMulti AndAlso gNew.GetGeometryCount() > 0 Then gOut.AddGeometryDirectly(gNew)
        Next
        Return gOut
    End Function

    ''' <summary>
    ''' The ring as a closed curve by SmoothBZCardinal (dTension 0 the Bezier curve through the
    ''' vertices, 1 the straight edges; iSteps points per edge): the ring is smoothed with its last
    ''' corner before it and its second vertex after it, so that the tangents wrap round, and the
    ''' curve of its own edges is kept.
    ''' </summary>
    Private Function SmoothRingCardinal(ByVal pts As List(Of Double()), ByVal iSteps As Integer, ByVal dTension As Double) As List(Of Double())
        Dim n As Integer = pts.Count - 1
        Dim padded As New List(Of Double()) From {pts(n - 1)}
        padded.AddRange(pts)
        padded.Add(pts(1))
        Dim res As List(Of Double()) = SmoothBZCardinal(padded, iSteps, dTension).GetRange(iSteps, n * iSteps)
        res.Add(res(0))
        Return res
    End Function

    ''' <summary>
    ''' Closed (periodic) uniform B-spline of degree iDegree (at most corners - 1) with the ring's
    ''' vertices as control points, evaluated by de Boor at iSteps points per edge.
    ''' </summary>
    Private Function SmoothRingBSpline(ByVal pts As List(Of Double()), ByVal iSteps As Integer, ByVal iDegree As Integer) As List(Of Double())
        Dim n As Integer = pts.Count - 1
        Dim p As Integer = Math.Max(1, Math.Min(iDegree, n - 1))
        Dim res As New List(Of Double())
        For s As Integer = 0 To n * iSteps - 1
            Dim u As Double = s / iSteps
            Dim k As Integer = s \ iSteps
            Dim d As New List(Of Double())
            For j As Integer = 0 To p
                d.Add(pts(((k - p + j) Mod n + n) Mod n))
            Next
            For r As Integer = 1 To p
                For j As Integer = p To r Step -1
                    Dim a As Double = (u - (k - p + j)) / (p + 1 - r)
                    d(j) = SmoothBZLerp(d(j - 1), d(j), a)
                Next
            Next
            res.Add(d(p))
        Next
        res.Add(res(0))
        Return res
    End Function

End Module
End Namespace
