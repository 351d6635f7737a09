Option Strict On

Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.25.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>SnapPointFeatures' option for snapping to the reference vertices only.</summary>
    Private Const SnapToVertices As String = "v1"

    ''' <summary>
    ''' ThinPointFeatureClass with the layer's default fuzzy tolerance: the longer side of its
    ''' extent / 10000, the tolerance the program proposes to its cleaning wizards. A point within
    ''' it of a point kept before is dropped (and linked to that point in sOutLinkName, when given).
    ''' </summary>
    Public Function CleanPointFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                           ByVal sOutLinkName As String, ByVal sOption As String) As DatasetHandle
        Dim e As Envelope = srcFeatLay.GetExtent()
        Dim dTol As Double = Math.Max(e.MaxX - e.MinX, e.MaxY - e.MinY) / 10000
        Return ThinPointFeatureClass(srcFeatLay, sOutFName, dTol, sOutLinkName, StringDecoder.Decode(324),
                                     StringDecoder.Decode(64665), sOption)
    End Function

    ''' <summary>
    ''' DBSCAN over the features' points (a polygon's or line's centroid): a point with at least
    ''' iMinPoints points, itself included, within dTol is a core point; a cluster is what the cores
    ''' reach through each other, with the points within dTol of them. Clusters are numbered from
    ''' 1 in reading order. sOutType "Point" writes every point with its fields and CLUSTER_ID (0
    ''' for noise); anything else one polygon per cluster, as GeoprocessingTools' cluster polygons
    ''' (the convex hull of its points, dTol/2 out) with CLUSTER_ID and NUM_POINTS.
    ''' </summary>
    Public Function PointsDBScanClusters(ByVal ds As DatasetHandle, ByVal sOutFName As String, ByVal dTol As Double,
                                         ByVal iMinPoints As Integer, ByVal sOutType As String) As DatasetHandle
        If dTol <= 0 OrElse iMinPoints < 1 Then Return Nothing
        Dim pts As New List(Of Double())
        ForEachPoint(ds, Sub(f, p) pts.Add(p))
        Dim oTree As KdTree(Of Integer) = GeoprocessingTools.BuildPointTree(pts)
        ' The tree finds points closer than its radius, so a pair exactly dTol apart needs a hair more.
        Dim Neighbours As Func(Of Integer, List(Of Integer)) =
            Function(i)
                Dim oList As New List(Of Integer)
                Dim nn As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(pts(i), pts.Count, dTol * (1 + 0.000000001))
                While nn.MoveNext()
                    oList.Add(nn.CurrentItem)
                End While
                Return oList
            End Function
        ' -1 not yet visited, 0 noise, else the cluster.
        Dim iCluster(pts.Count - 1) As Integer
        Dim nClusters As Integer = 0
        For i As Integer = 0 To pts.Count - 1
            iCluster(i) = -1
        Next
        For i As Integer = 0 To pts.Count - 1
            If iCluster(i) <> -1 Then Continue For
            Dim oNear As List(Of Integer) = Neighbours(i)
            If oNear.Count < iMinPoints Then
                iCluster(i) = 0
                Continue For
            End If
            nClusters += 1
            iCluster(i) = nClusters
            Dim oQueue As New Queue(Of Integer)(oNear)
            While oQueue.Count > 0
                Dim j As Integer = oQueue.Dequeue()
                If iCluster(j) = 0 Then iCluster(j) = nClusters
                If iCluster(j) <> -1 Then Continue While
                iCluster(j) = nClusters
                Dim oNearJ As List(Of Integer) = Neighbours(j)
                If oNearJ.Count >= iMinPoints Then oNearJ.ForEach(AddressOf oQueue.Enqueue)
            End While
        Next

        Dim hOut As DatasetHandle
        If String.Equals(Trim(sOutType), "Point", StringComparison.OrdinalIgnoreCase) Then
            hOut = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, ds.ActiveLayer.GetSpatialRef())
            If hOut Is Nothing Then Return Nothing
            hOut.CopyFields(ds)
            Dim iField As Integer = LinePartTools.AddField(hOut, "CLUSTER_ID", FieldType.OFTInteger)
            Dim k As Integer = 0
            ForEachPoint(ds, Sub(f, p)
                                 Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), g As Geometry = FeatureGenerator.PointAt(p)
                                     DatasetHandle.CopyAttributes(f, o)
                                     o.SetField(iField, iCluster(k))
                                     o.SetGeometry(g)
                                     hOut.ActiveLayer.CreateFeature(o)
                                 End Using
                                 k += 1
                             End Sub)
            Return hOut
        End If
        hOut = GeoprocessingTools.CreateClusterOutput(sOutFName, ds)
        If hOut Is Nothing Then Return Nothing
        For c As Integer = 1 To nClusters
            Using oPoints As New Geometry(wkbGeometryType.wkbMultiPoint)
                For i As Integer = 0 To pts.Count - 1
                    If iCluster(i) = c Then oPoints.AddGeometryDirectly(FeatureGenerator.PointAt(pts(i)))
                Next
                Using oHull As Geometry = oPoints.ConvexHull()
                    GeoprocessingTools.WriteClusterPolygon(hOut, hOut.ActiveLayer.GetLayerDefn(), c - 1, oPoints.GetGeometryCount(), oHull.Buffer(dTol / 2))
                End Using
            End Using
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' Spreads the points that share a location (same X and Y) over dDistance around it: with
    ''' sMethod 91892 (the wizard's random choice) each at a random place within dDistance, else
    ''' evenly on the circle of radius dDistance, the first to the north. A point alone at its
    ''' place stays. Every point is written with its fields.
    ''' </summary>
    Public Function DispersePointFeatures(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dDistance As Double, ByVal sMethod As String) As DatasetHandle
        If dDistance <= 0 Then Return Nothing
        Dim bRandom As Boolean = String.Equals(Trim(sMethod), StringDecoder.Decode(91892), StringComparison.OrdinalIgnoreCase)
        Dim pts As New List(Of Double())
        ForEachPoint(ds, Sub(f, p) pts.Add(p))
        Dim oAt As New Dictionary(Of String, List(Of Integer))
        For i As Integer = 0 To pts.Count - 1
            Dim sKey As String = pts(i)(0).ToString("R", Globalization.CultureInfo.InvariantCulture) & " " & pts(i)(1).ToString("R", Globalization.CultureInfo.InvariantCulture)
            If Not oAt.ContainsKey(sKey) Then oAt(sKey) = New List(Of Integer)
            oAt(sKey).Add(i)
        Next
        Dim oRandom As New Random()
        Dim moved As Double()() = New Double(pts.Count - 1)() {}
        For Each group As List(Of Integer) In oAt.Values
            For k As Integer = 0 To group.Count - 1
                Dim p As Double() = pts(group(k))
                If group.Count = 1 Then
                    moved(group(k)) = p
                    Continue For
                End If
                Dim dAngle As Double = 2 * Math.PI * If(bRandom, oRandom.NextDouble(), k / group.Count)
                Dim dRadius As Double = If(bRandom, dDistance * Math.Sqrt(oRandom.NextDouble()), dDistance)
                moved(group(k)) = {p(0) + dRadius * Math.Sin(dAngle), p(1) + dRadius * Math.Cos(dAngle)}
            Next
        Next
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, ds.ActiveLayer.GetGeomType(), ds.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(ds)
        Dim n As Integer = 0
        ForEachPoint(ds, Sub(f, p)
                             Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), g As Geometry = f.GetGeometryRef().Clone()
                                 If g.Is3D() <> 0 Then g.SetPoint(0, moved(n)(0), moved(n)(1), g.GetZ(0)) Else g.SetPoint_2D(0, moved(n)(0), moved(n)(1))
                                 DatasetHandle.CopyAttributes(f, o)
                                 o.SetGeometry(g)
                                 hOut.ActiveLayer.CreateFeature(o)
                             End Using
                             n += 1
                         End Sub)
        Return hOut
    End Function

    ''' <summary>
    ''' Writes each input point (a centroid for other geometries) with its fields and, from the
    ''' nearest reference point or vertex within dTol: REF_FID (its feature), DISTANCE and ANGLE
    ''' (degrees clockwise from north, from the reference point to the input point; unset when
    ''' they coincide). A point with no reference within dTol keeps these fields empty. The work
    ''' and the output are in the input's spatial reference, or the reference's without
    ''' bKeepSourceSref.
    ''' </summary>
    Public Function PointsAngleAndPositionFromReference(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                                        ByVal sOutFName As String, ByVal dTol As Double,
                                                        ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim oSrcSrs As SpatialReference = srcFeatLay.ActiveLayer.GetSpatialRef()
        Dim oRefSrs As SpatialReference = refFeatLay.ActiveLayer.GetSpatialRef()
        Dim oOutSrs As SpatialReference = If(bKeepSourceSref OrElse oRefSrs Is Nothing, oSrcSrs, oRefSrs)
        Dim oTree As New KdTree(Of Integer)(2)
        Dim refPts As New List(Of Double())
        Dim refFids As New List(Of Long)
        Dim ctRef As CoordinateTransformation = LinePartTools.Transformation(oRefSrs, oOutSrs)
        refFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = refFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            For Each part As List(Of LinePartTools.Pt) In LinePartTools.Parts(ReferenceLineTools.GeometryIn(f, ctRef))
                For Each v As LinePartTools.Pt In part
                    oTree.Insert({v.X, v.Y}, refPts.Count)
                    refPts.Add({v.X, v.Y})
                    refFids.Add(f.GetFID())
                Next
            Next
            f.Dispose()
            f = refFeatLay.ActiveLayer.GetNextFeature()
        End While

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, oOutSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(srcFeatLay)
        Dim iFid As Integer = LinePartTools.AddField(hOut, "REF_FID", FieldType.OFTInteger)
        Dim iDist As Integer = LinePartTools.AddField(hOut, "DISTANCE", FieldType.OFTReal)
        Dim iAngle As Integer = LinePartTools.AddField(hOut, "ANGLE", FieldType.OFTReal)
        Dim ctSrc As CoordinateTransformation = LinePartTools.Transformation(oSrcSrs, oOutSrs)
        ForEachPoint(srcFeatLay, Sub(src, p)
                                     Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), g As Geometry = FeatureGenerator.PointAt(p)
                                         If ctSrc IsNot Nothing Then g.Transform(ctSrc)
                                         DatasetHandle.CopyAttributes(src, o)
                                         o.SetGeometry(g)
                                         Dim q As Double() = {g.GetX(0), g.GetY(0)}
                                         Dim nn As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(q, 1, dTol * (1 + 0.000000001))
                                         If nn.MoveNext() Then
                                             Dim r As Double() = refPts(nn.CurrentItem)
                                             o.SetField(iFid, CInt(refFids(nn.CurrentItem)))
                                             o.SetField(iDist, nn.Distance)
                                             If nn.Distance > 0 Then
                                                 Dim dAz As Double = Math.Atan2(q(0) - r(0), q(1) - r(1)) * 180 / Math.PI
                                                 o.SetField(iAngle, If(dAz < 0, dAz + 360, dAz))
                                             End If
                                         End If
                                         hOut.ActiveLayer.CreateFeature(o)
                                     End Using
                                 End Sub)
        Return hOut
    End Function

    ''' <summary>
    ''' A rectangle at each point (a centroid for other geometries), with the point's fields:
    ''' dWidth along X and dLength along Y before turning, each taken from sWidthField /
    ''' sLengthField when named; the point is its corner sLocation ("LB" left bottom, "LT", "RT",
    ''' "RB"), else its centre; turned dAngle (or sAngleField's) degrees counterclockwise about the
    ''' point. A feature whose width or length is not above 0 gets no rectangle. Nothing when a
    ''' named field is not in the layer.
    ''' </summary>
    Public Function PointsToRectanglePolygons(ByVal ds As DatasetHandle, ByVal sOutFName As String, ByVal sLocation As String,
                                              ByVal dWidth As Double, ByVal sWidthField As String,
                                              ByVal dLength As Double, ByVal sLengthField As String,
                                              ByVal dAngle As Double, ByVal sAngleField As String) As DatasetHandle
        Dim iWidth, iLength, iAngle As Integer
        If Not FeatureGenerator.InPolygonField(ds, sWidthField, iWidth) OrElse Not FeatureGenerator.InPolygonField(ds, sLengthField, iLength) OrElse
           Not FeatureGenerator.InPolygonField(ds, sAngleField, iAngle) Then Return Nothing
        Dim dX0, dY0 As Double
        Select Case Trim(sLocation).ToUpperInvariant()
            Case "LB" : dX0 = 0 : dY0 = 0
            Case "LT" : dX0 = 0 : dY0 = -1
            Case "RT" : dX0 = -1 : dY0 = -1
            Case "RB" : dX0 = -1 : dY0 = 0
            Case Else : dX0 = -0.5 : dY0 = -0.5
        End Select
        Return WriteShapesAtPoints(ds, sOutFName,
            Function(f, p)
                Dim w As Double = ShapeValue(f, iWidth, dWidth), l As Double = ShapeValue(f, iLength, dLength)
                If w <= 0 OrElse l <= 0 Then Return Nothing
                Dim x0 As Double = dX0 * w, y0 As Double = dY0 * l
                Return TurnedRing(p, New List(Of Double()) From {New Double() {x0, y0}, New Double() {x0 + w, y0},
                                  New Double() {x0 + w, y0 + l}, New Double() {x0, y0 + l}}, ShapeValue(f, iAngle, dAngle))
            End Function)
    End Function

    ''' <summary>
    ''' A regular polygon of iSides sides around each point (a centroid for other geometries), with
    ''' the point's fields. Its size is dSize (or sSizeField's value) read by sSizeType: 91736 the
    ''' radius of the circle it is inscribed in, 91753 the radius of the circle it is drawn about,
    ''' else (91772, the wizard's default) the side length. Unturned its lowest side is level; it
    ''' is turned dAngle (or sAngleField's) degrees counterclockwise. A feature whose size is not
    ''' above 0 gets no polygon. Nothing for fewer than 3 sides or a named field not in the layer.
    ''' </summary>
    Public Function PointsToRegularPolygonFeatures(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                                   ByVal iSides As Integer, ByVal sSizeType As String,
                                                   ByVal dSize As Double, ByVal sSizeField As String,
                                                   ByVal dAngle As Double, ByVal sAngleField As String) As DatasetHandle
        If iSides < 3 Then Return Nothing
        Dim iSize, iAngle As Integer
        If Not FeatureGenerator.InPolygonField(ds, sSizeField, iSize) OrElse Not FeatureGenerator.InPolygonField(ds, sAngleField, iAngle) Then Return Nothing
        Dim dHalf As Double = Math.PI / iSides
        ' The circumradius for a size of 1.
        Dim dRadius As Double = 1 / (2 * Math.Sin(dHalf))
        If Trim(sSizeType) = StringDecoder.Decode(91736) Then dRadius = 1
        If Trim(sSizeType) = StringDecoder.Decode(91753) Then dRadius = 1 / Math.Cos(dHalf)
        Return WriteShapesAtPoints(ds, sOutFName,
            Function(f, p)
                Dim s As Double = ShapeValue(f, iSize, dSize)
                If s <= 0 Then Return Nothing
                Dim corners As New List(Of Double())
                For k As Integer = 0 To iSides - 1
                    Dim a As Double = -Math.PI / 2 - dHalf + 2 * dHalf * k
                    corners.Add({s * dRadius * Math.Cos(a), s * dRadius * Math.Sin(a)})
                Next
                Return TurnedRing(p, corners, ShapeValue(f, iAngle, dAngle))
            End Function)
    End Function

    ''' <summary>
    ''' Moves every point of the input (every vertex of other geometries) that lies within dSnapTol
    ''' of a reference feature onto its nearest vertex (sSnapToWhat "v1"), else onto its nearest
    ''' vertex or edge point, as DistanceSelectors' snap workers do (ReferenceParts); with
    ''' bSnapToZ a moved point takes the reference's Z (when it has Z). Every feature is written with
    ''' its fields. The work and the output are in the input's spatial reference, or the
    ''' reference's without bKeepSourceSref.
    ''' </summary>
    Public Function SnapPointFeatures(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                      ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapToWhat As String,
                                      ByVal bSnapToZ As Boolean, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Dim oIn As Layer = srcFeatLay.ActiveLayer
        Dim oSrcSrs As SpatialReference = oIn.GetSpatialRef()
        Dim oRefSrs As SpatialReference = refFeatLay.ActiveLayer.GetSpatialRef()
        Dim oOutSrs As SpatialReference = If(bKeepSourceSref OrElse oRefSrs Is Nothing, oSrcSrs, oRefSrs)
        Dim oRefs As New ReferenceParts(refFeatLay, LinePartTools.Transformation(oRefSrs, oOutSrs), False)
        Dim ctSrc As CoordinateTransformation = LinePartTools.Transformation(oSrcSrs, oOutSrs)
        Dim bRefZ As Boolean = bSnapToZ AndAlso oRefs.HasZ
        Dim bToEdges As Boolean = Not String.Equals(Trim(sSnapToWhat), SnapToVertices, StringComparison.OrdinalIgnoreCase)
        Dim eType As wkbGeometryType = oIn.GetGeomType()
        If bRefZ Then eType = CType(CInt(eType) Or Ogr.wkb25DBit, wkbGeometryType)
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, oOutSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(srcFeatLay)
        oIn.ResetReading()
        Dim f As Feature = oIn.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), g As Geometry = ReferenceLineTools.GeometryIn(f, ctSrc)
                DatasetHandle.CopyAttributes(f, o)
                If g IsNot Nothing Then
                    SnapVertices(g, oRefs, dSnapTol, bToEdges, bRefZ)
                    o.SetGeometry(g)
                End If
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = oIn.GetNextFeature()
        End While
        Return hOut
    End Function

    Private Sub SnapVertices(ByVal g As Geometry, ByVal oRefs As ReferenceParts, ByVal dTol As Double,
                             ByVal bToEdges As Boolean, ByVal bRefZ As Boolean)
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                SnapVertices(g.GetGeometryRef(i), oRefs, dTol, bToEdges, bRefZ)
            Next
            Return
        End If
        For i As Integer = 0 To g.GetPointCount() - 1
            Dim q As LinePartTools.Pt
            If Not oRefs.Nearest(New LinePartTools.Pt(g.GetX(i), g.GetY(i), g.GetZ(i)), dTol, bToEdges, q) Then Continue For
            If bRefZ Then
                g.SetPoint(i, q.X, q.Y, q.Z)
            ElseIf g.Is3D() <> 0 Then
                g.SetPoint(i, q.X, q.Y, g.GetZ(i))
            Else
                g.SetPoint_2D(i, q.X, q.Y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Calls Action with each feature that has a geometry, in reading order, and its point: a
    ''' point's own, else the geometry's centroid.
    ''' </summary>
    Private Sub ForEachPoint(ByVal ds As DatasetHandle, ByVal Action As Action(Of Feature, Double()))
        ds.ActiveLayer.ResetReading()
        Dim f As Feature = ds.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                If g.GetGeometryCount() = 0 AndAlso g.GetPointCount() = 1 Then
                    Action(f, {g.GetX(0), g.GetY(0)})
                Else
                    Using c As Geometry = g.Centroid()
                        Action(f, {c.GetX(0), c.GetY(0)})
                    End Using
                End If
            End If
            f.Dispose()
            f = ds.ActiveLayer.GetNextFeature()
        End While
    End Sub

    ''' <summary>
    ''' The polygon output of the shape workers: for each feature's point, the polygon Shape makes
    ''' (none when it gives Nothing), with the feature's fields.
    ''' </summary>
    Private Function WriteShapesAtPoints(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                         ByVal Shape As Func(Of Feature, Double(), Geometry)) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, ds.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(ds)
        ForEachPoint(ds, Sub(f, p)
                             Dim g As Geometry = Shape(f, p)
                             If g Is Nothing Then Return
                             FeatureGenerator.WriteGeneratedFeature(hOut, g, f)
                             g.Dispose()
                         End Sub)
        Return hOut
    End Function

    ''' <summary>The closed ring of the corners (offsets from p) turned dAngle degrees counterclockwise about p.</summary>
    Private Function TurnedRing(ByVal p As Double(), ByVal corners As List(Of Double()), ByVal dAngle As Double) As Geometry
        Dim a As Double = dAngle * Math.PI / 180
        Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
        For Each c As Double() In corners.Concat({corners(0)})
            oRing.AddPoint_2D(p(0) + c(0) * Math.Cos(a) - c(1) * Math.Sin(a), p(1) + c(0) * Math.Sin(a) + c(1) * Math.Cos(a))
        Next
        Dim oPoly As New Geometry(wkbGeometryType.wkbPolygon)
        oPoly.AddGeometryDirectly(oRing)
        Return oPoly
    End Function

    ''' <summary>The feature's value of field iField, or dValue when there is no field.</summary>
    Private Function ShapeValue(ByVal f As Feature, ByVal iField As Integer, ByVal dValue As Double) As Double
        Return If(iField < 0, dValue, f.GetFieldAsDouble(iField))
    End Function

End Module
End Namespace
