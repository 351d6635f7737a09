Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Builds polygons around clusters of points; dTol is both the cluster distance and the size of
    ''' the grid cells the polygons are made of, which keeps them simple.
    ''' Points at most dTol apart (directly or through a chain of such points) form one cluster. Its
    ''' polygon is made of the cells of a grid of cell size dTol (anchored at the points' lower-left)
    ''' that hold its points, joined where two linked points lie in diagonal cells by the cell their
    ''' link crosses, so it has straight edges and encloses unlinked gaps as holes; bRemoveHoles
    ''' fills them. Each polygon gets CLUSTER_ID and NUM_POINTS. dTol &lt;= 0 (the entry's "no
    ''' reduction") leaves no distance to cluster by and gives no output.
    ''' </summary>
    Public Function MakePolygonsFromPointsCS(ByVal pDS As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dTol As Double, ByVal bRemoveHoles As Boolean) As DatasetHandle
        If dTol <= 0 Then
            GeneralConstants.WriteToLogFile("Cluster tolerance must be greater than 0.", "MakePolygonsFromPointsCS", False)
            Return Nothing
        End If
        Dim pts As List(Of Double()) = Nothing
        Dim links As List(Of Integer()) = Nothing
        Dim clusters As List(Of List(Of Integer)) = ClusterPointsByDistance(pDS, dTol, pts, links)
        Dim hOut As DatasetHandle = CreateClusterOutput(sOutFName, pDS)
        If hOut Is Nothing Then Return Nothing
        Dim dX0 As Double = Double.MaxValue, dY0 As Double = Double.MaxValue
        For Each p As Double() In pts
            dX0 = Math.Min(dX0, p(0))
            dY0 = Math.Min(dY0, p(1))
        Next
        ' Cell of each point, and cluster of each point for its links.
        Dim cellOf(pts.Count - 1) As Long
        Dim iClusterOf(pts.Count - 1) As Integer
        For i As Integer = 0 To pts.Count - 1
            cellOf(i) = ClusterCellKey(CLng(Math.Floor((pts(i)(0) - dX0) / dTol)), CLng(Math.Floor((pts(i)(1) - dY0) / dTol)))
        Next
        Dim cells As New List(Of HashSet(Of Long))
        For c As Integer = 0 To clusters.Count - 1
            Dim oSet As New HashSet(Of Long)
            For Each i As Integer In clusters(c)
                oSet.Add(cellOf(i))
                iClusterOf(i) = c
            Next
            cells.Add(oSet)
        Next
        ' Points at most dTol apart lie in the same, side-by-side or diagonal cells; a diagonal pair
        ' is joined through the cell its link enters first.
        For Each l As Integer() In links
            Dim i1 As Long = cellOf(l(0)) >> 32, j1 As Long = cellOf(l(0)) And &HFFFFFFFFL
            Dim i2 As Long = cellOf(l(1)) >> 32, j2 As Long = cellOf(l(1)) And &HFFFFFFFFL
            If i1 = i2 OrElse j1 = j2 Then Continue For
            Dim p1 As Double() = pts(l(0)), p2 As Double() = pts(l(1))
            Dim tx As Double = (dX0 + Math.Max(i1, i2) * dTol - p1(0)) / (p2(0) - p1(0))
            Dim ty As Double = (dY0 + Math.Max(j1, j2) * dTol - p1(1)) / (p2(1) - p1(1))
            cells(iClusterOf(l(0))).Add(If(tx < ty, ClusterCellKey(i2, j1), ClusterCellKey(i1, j2)))
        Next

        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        hOut.ActiveLayer.StartTransaction()
        For c As Integer = 0 To clusters.Count - 1
            Using oSquares As New Geometry(wkbGeometryType.wkbMultiPolygon)
                For Each k As Long In cells(c)
                    Dim x As Double = dX0 + (k >> 32) * dTol, y As Double = dY0 + (k And &HFFFFFFFFL) * dTol
                    Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
                    oRing.AddPoint_2D(x, y)
                    oRing.AddPoint_2D(x, y + dTol)
                    oRing.AddPoint_2D(x + dTol, y + dTol)
                    oRing.AddPoint_2D(x + dTol, y)
                    oRing.AddPoint_2D(x, y)
                    Dim oSquare As New Geometry(wkbGeometryType.wkbPolygon)
                    oSquare.AddGeometryDirectly(oRing)
                    oSquares.AddGeometryDirectly(oSquare)
                Next
                ' The union keeps the cell corners along straight edges; simplifying by 0 drops them.
                Dim oPoly As Geometry
                Using oUnion As Geometry = oSquares.UnionCascaded()
                    oPoly = oUnion.SimplifyPreserveTopology(0)
                End Using
                If bRemoveHoles Then oPoly = ClusterOuterRings(oPoly)
                WriteClusterPolygon(hOut, oDefn, c, clusters(c).Count, oPoly)
            End Using
        Next
        hOut.ActiveLayer.CommitTransaction()
        Return hOut
    End Function

    Private Function ClusterCellKey(ByVal i As Long, ByVal j As Long) As Long
        Return (i << 32) Or j
    End Function

    ''' <summary>
    ''' The polygon (or each part of a multipolygon) without its holes.
    ''' </summary>
    Private Function ClusterOuterRings(ByVal oPoly As Geometry) As Geometry
        If oPoly.GetGeometryType() = wkbGeometryType.wkbMultiPolygon Then
            Dim oParts As New Geometry(wkbGeometryType.wkbMultiPolygon)
            For k As Integer = 0 To oPoly.GetGeometryCount() - 1
                oParts.AddGeometryDirectly(ClusterOuterRings(oPoly.GetGeometryRef(k)))
            Next
            Return oParts
        End If
        Dim oOuter As New Geometry(wkbGeometryType.wkbPolygon)
        oOuter.AddGeometry(oPoly.GetGeometryRef(0))
        Return oOuter
    End Function

    ''' <summary>
    ''' Polygon output of the cluster tools: the input's spatial reference, CLUSTER_ID and NUM_POINTS.
    ''' </summary>
    Friend Function CreateClusterOutput(ByVal sOutFName As String, ByVal pDS As DatasetHandle) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, pDS.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.ActiveLayer.CreateField(New FieldDefn("CLUSTER_ID", FieldType.OFTInteger), 1)
        hOut.ActiveLayer.CreateField(New FieldDefn("NUM_POINTS", FieldType.OFTInteger), 1)
        Return hOut
    End Function

    Friend Sub WriteClusterPolygon(ByVal hOut As DatasetHandle, ByVal oDefn As FeatureDefn, ByVal iCluster As Integer,
                                   ByVal iNumPoints As Integer, ByVal oPoly As Geometry)
        Using f As New Feature(oDefn)
            f.SetField(0, iCluster + 1)
            f.SetField(1, iNumPoints)
            f.SetGeometry(oPoly)
            hOut.ActiveLayer.CreateFeature(f)
        End Using
        oPoly.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the points of pDS (x, y into pts, in reading order) and groups them: points at most dTol
    ''' apart share a cluster, and so do chains of such points. links receives every such pair
    ''' (lower index first). Clusters are lists of indexes into pts, ordered by their first point.
    ''' </summary>
    Friend Function ClusterPointsByDistance(ByVal pDS As DatasetHandle, ByVal dTol As Double,
                                            ByRef pts As List(Of Double()), ByRef links As List(Of Integer())) As List(Of List(Of Integer))
        pts = New List(Of Double())
        links = New List(Of Integer())
        Dim oLayer As Layer = pDS.ActiveLayer
        oLayer.ResetReading()
        Dim f As Feature = oLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then pts.Add(New Double() {g.GetX(0), g.GetY(0)})
            f.Dispose()
            f = oLayer.GetNextFeature()
        End While

        Dim oTree As KdTree(Of Integer) = BuildPointTree(pts)
        Dim root(pts.Count - 1) As Integer
        For i As Integer = 0 To pts.Count - 1
            root(i) = i
        Next
        ' The tree finds points closer than its radius, so a pair exactly dTol apart needs a hair more.
        Dim dRadius As Double = dTol * (1 + 0.000000001)
        For i As Integer = 0 To pts.Count - 1
            Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(pts(i), pts.Count, dRadius)
            While oNear.MoveNext()
                Dim j As Integer = oNear.CurrentItem
                If j <= i Then Continue While
                links.Add(New Integer() {i, j})
                Dim ri As Integer = ClusterRoot(root, i), rj As Integer = ClusterRoot(root, j)
                If ri <> rj Then root(Math.Max(ri, rj)) = Math.Min(ri, rj)
            End While
        Next

        Dim clusters As New List(Of List(Of Integer))
        Dim index As New Dictionary(Of Integer, List(Of Integer))
        For i As Integer = 0 To pts.Count - 1
            Dim r As Integer = ClusterRoot(root, i)
            If Not index.ContainsKey(r) Then
                index(r) = New List(Of Integer)
                clusters.Add(index(r))
            End If
            index(r).Add(i)
        Next
        Return clusters
    End Function

    Private Function ClusterRoot(ByVal root As Integer(), ByVal i As Integer) As Integer
        While root(i) <> i
            root(i) = root(root(i))
            i = root(i)
        End While
        Return i
    End Function

End Module
End Namespace
