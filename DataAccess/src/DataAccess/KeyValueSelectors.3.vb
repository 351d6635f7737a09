Option Strict On

Imports OSGeo.OGR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.3.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Builds "Convex" or "Concave" polygons around point clusters; the entry passes "" as sOutLinkName.
    ''' Points at most dTol apart (directly or through a chain) form one cluster, as in
    ''' GeoprocessingTools.MakePolygonsFromPointsCS. Its polygon has rounded edges dTol/2 out from:
    ''' "Convex" (also the default) the convex hull of its points; "Concave..." the links between
    ''' its points (slow on dense clusters); "ConvexClip" the convex hull, cut back to within dTol of
    ''' a point. Each polygon gets CLUSTER_ID and NUM_POINTS. sPolygonType (the polygon type code)
    ''' and sOutLinkName ("") are passed by the entry and not needed here; sProcName names the log
    ''' source.
    ''' </summary>
    Public Function CreateClusterPolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String, ByVal dTol As Double,
                                          ByVal sOutLinkName As String, ByVal sPolygonType As String,
                                          ByVal sClusterPolygonType As String, ByVal sProcName As String) As DatasetHandle
        If dTol <= 0 Then
            GeneralConstants.WriteToLogFile("Cluster tolerance must be greater than 0.", sProcName, False)
            Return Nothing
        End If
        Dim sType As String = Trim(If(sClusterPolygonType, ""))
        Dim pts As List(Of Double()) = Nothing
        Dim links As List(Of Integer()) = Nothing
        Dim clusters As List(Of List(Of Integer)) = GeoprocessingTools.ClusterPointsByDistance(pDS, dTol, pts, links)
        Dim hOut As DatasetHandle = GeoprocessingTools.CreateClusterOutput(sOutFName, pDS)
        If hOut Is Nothing Then Return Nothing

        ' Links of each cluster, found through the cluster of their first point.
        Dim iClusterOf(pts.Count - 1) As Integer
        For c As Integer = 0 To clusters.Count - 1
            For Each i As Integer In clusters(c)
                iClusterOf(i) = c
            Next
        Next
        Dim clusterLinks As New List(Of List(Of Integer()))
        For c As Integer = 0 To clusters.Count - 1
            clusterLinks.Add(New List(Of Integer()))
        Next
        For Each l As Integer() In links
            clusterLinks(iClusterOf(l(0))).Add(l)
        Next

        Dim oDefn As FeatureDefn = hOut.ActiveLayer.GetLayerDefn()
        hOut.ActiveLayer.StartTransaction()
        For c As Integer = 0 To clusters.Count - 1
            Dim oPoly As Geometry
            Using oPoints As New Geometry(wkbGeometryType.wkbMultiPoint)
                For Each i As Integer In clusters(c)
                    Dim oPoint As New Geometry(wkbGeometryType.wkbPoint)
                    oPoint.AddPoint_2D(pts(i)(0), pts(i)(1))
                    oPoints.AddGeometryDirectly(oPoint)
                Next
                If sType.StartsWith("Concave", StringComparison.OrdinalIgnoreCase) AndAlso clusterLinks(c).Count > 0 Then
                    ' Buffering each link and merging them is much faster than buffering all links at once.
                    Using oLinks As New Geometry(wkbGeometryType.wkbMultiPolygon)
                        For Each l As Integer() In clusterLinks(c)
                            Using oLine As New Geometry(wkbGeometryType.wkbLineString)
                                oLine.AddPoint_2D(pts(l(0))(0), pts(l(0))(1))
                                oLine.AddPoint_2D(pts(l(1))(0), pts(l(1))(1))
                                oLinks.AddGeometryDirectly(oLine.Buffer(dTol / 2))
                            End Using
                        Next
                        oPoly = oLinks.UnionCascaded()
                    End Using
                Else
                    Using oHull As Geometry = oPoints.ConvexHull()
                        oPoly = oHull.Buffer(dTol / 2)
                    End Using
                    If String.Equals(sType, "ConvexClip", StringComparison.OrdinalIgnoreCase) Then
                        Using oNear As Geometry = oPoints.Buffer(dTol), oHullBuffer As Geometry = oPoly
                            oPoly = oHullBuffer.Intersection(oNear)
                        End Using
                    End If
                End If
            End Using
            GeoprocessingTools.WriteClusterPolygon(hOut, oDefn, c, clusters(c).Count, oPoly)
        Next
        hOut.ActiveLayer.CommitTransaction()
        Return hOut
    End Function

End Module
End Namespace
