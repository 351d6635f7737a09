Option Strict On

Imports OSGeo.OGR

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.24.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Joins natural (Voronoi) neighbour points with lines no longer than dCutOff (0: no limit).
    ''' Two points are natural neighbours when their Voronoi cells share an edge; cells that meet
    ''' in one corner only (four points on a circle, as on a square grid) are not. Each pair gets
    ''' one line, from the point read first, with that point's attributes. Of points sharing one
    ''' place only the first takes part.
    ''' </summary>
    Public Function VoronoiDiagramToLines(ByVal eInLayer As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dCutOff As Double) As DatasetHandle
        ' The first feature at each place, and its X, Y.
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As New List(Of Double())
        Dim oPlaces As New HashSet(Of String)
        eInLayer.ActiveLayer.ResetReading()
        Dim f As Feature = eInLayer.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() AndAlso oPlaces.Add(g.GetX(0) & " " & g.GetY(0)) Then
                oPoints.Add(New Double() {g.GetX(0), g.GetY(0)})
                oFeatures.Add(f)
            Else
                f.Dispose()
            End If
            f = eInLayer.ActiveLayer.GetNextFeature()
        End While

        Dim oPairs As New SortedSet(Of Tuple(Of Integer, Integer))
        If oPoints.Count > 1 Then oPairs = VoronoiNeighbourPairs(oPoints)

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, eInLayer.ActiveLayer.GetSpatialRef())
        If oOutDS IsNot Nothing Then
            oOutDS.CopyFields(eInLayer)
            For Each oPair As Tuple(Of Integer, Integer) In oPairs
                Dim p As Double() = oPoints(oPair.Item1), q As Double() = oPoints(oPair.Item2)
                Dim dLength As Double = Math.Sqrt((p(0) - q(0)) ^ 2 + (p(1) - q(1)) ^ 2)
                If dCutOff > 0 AndAlso dLength > dCutOff Then Continue For
                Using oLine As New Geometry(wkbGeometryType.wkbLineString), oOut As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                    oLine.AddPoint_2D(p(0), p(1))
                    oLine.AddPoint_2D(q(0), q(1))
                    oOut.SetGeometry(oLine)
                    DatasetHandle.CopyAttributes(oFeatures(oPair.Item1), oOut)
                    oOutDS.ActiveLayer.CreateFeature(oOut)
                End Using
            Next
        End If
        For Each oFeature As Feature In oFeatures
            oFeature.Dispose()
        Next
        Return oOutDS
    End Function

    ''' <summary>
    ''' The pairs (lower index first) of points whose Voronoi cells share an edge. GEOS gives the
    ''' diagram's edges; an edge lies on the bisector of its two points, which are the two points
    ''' nearest to its middle. The diagram is cut to the points' extent widened a hundredfold, so
    ''' only neighbours whose whole common edge lies farther out are missed. Edges shorter than a
    ''' billionth of the extent plus the largest coordinate are corners where more than three cells
    ''' meet (four points on a circle), drawn apart by rounding.
    ''' </summary>
    Private Function VoronoiNeighbourPairs(ByVal oPoints As List(Of Double())) As SortedSet(Of Tuple(Of Integer, Integer))
        Dim oPairs As New SortedSet(Of Tuple(Of Integer, Integer))
        Dim oTree As New KdTree(Of Integer)(2)
        Dim oSites As New Geometry(wkbGeometryType.wkbMultiPoint)
        For i As Integer = 0 To oPoints.Count - 1
            oTree.Insert(oPoints(i), i)
            Dim oSite As New Geometry(wkbGeometryType.wkbPoint)
            oSite.AddPoint_2D(oPoints(i)(0), oPoints(i)(1))
            oSites.AddGeometryDirectly(oSite)
        Next
        Dim e As New OSGeo.OGR.Envelope()
        oSites.GetEnvelope(e)
        Dim dSize As Double = Math.Max(e.MaxX - e.MinX, e.MaxY - e.MinY)
        Dim dShortest As Double = (dSize + {e.MinX, e.MaxX, e.MinY, e.MaxY}.Max(Function(d) Math.Abs(d))) * 0.000000001
        Dim w As Double = 100 * dSize
        Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
        oRing.AddPoint_2D(e.MinX - w, e.MinY - w) : oRing.AddPoint_2D(e.MaxX + w, e.MinY - w) : oRing.AddPoint_2D(e.MaxX + w, e.MaxY + w)
        oRing.AddPoint_2D(e.MinX - w, e.MaxY + w) : oRing.AddPoint_2D(e.MinX - w, e.MinY - w)
        Using oFrame As New Geometry(wkbGeometryType.wkbPolygon)
            oFrame.AddGeometryDirectly(oRing)
            Using oEdges As Geometry = oSites.VoronoiDiagram(0, 1, oFrame)
                ' One edge (two points) comes back as a plain line.
                Dim oEdgeList As New List(Of Geometry)
                If oEdges.GetGeometryCount() = 0 AndAlso Not oEdges.IsEmpty() Then oEdgeList.Add(oEdges)
                For k As Integer = 0 To oEdges.GetGeometryCount() - 1
                    oEdgeList.Add(oEdges.GetGeometryRef(k))
                Next
                For Each oEdge As Geometry In oEdgeList
                    If oEdge.Length() <= dShortest Then Continue For
                    Dim n As Integer = oEdge.GetPointCount()
                    Dim oMiddle As Double() = {(oEdge.GetX(0) + oEdge.GetX(n - 1)) / 2, (oEdge.GetY(0) + oEdge.GetY(n - 1)) / 2}
                    Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(oMiddle, 2)
                    If Not oNear.MoveNext() Then Continue For
                    Dim i As Integer = oNear.CurrentItem
                    If Not oNear.MoveNext() Then Continue For
                    Dim j As Integer = oNear.CurrentItem
                    oPairs.Add(Tuple.Create(Math.Min(i, j), Math.Max(i, j)))
                Next
            End Using
        End Using
        oSites.Dispose()
        Return oPairs
    End Function

End Module
End Namespace
