Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Writes a line from each point to its nearest neighbour point, no longer than dCutOff. Each
    ''' line carries the attributes of the point it starts from, so a pair of points that are each
    ''' other's nearest gives two lines, one from each.
    ''' </summary>
    Public Function FindClosestPoint(ByVal oInDS As DatasetHandle, ByVal sOutFName As String, ByVal dCutOff As Double) As DatasetHandle
        Return ConnectPoints(oInDS, sOutFName, dCutOff, True, True)
    End Function

    ''' <summary>
    ''' Connects each point to every other point within dCutOff (the network of short vectors,
    ''' which may close into rings). A pair is written once, from the point read first, unless
    ''' bAddDuplicates also asks for the repeated vector B-A. Lines carry their start point's
    ''' attributes.
    ''' </summary>
    Public Function ConnectToClosestPoint(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dCutOff As Double, ByVal bAddDuplicates As Boolean) As DatasetHandle
        Return ConnectPoints(oInDS, sOutFName, dCutOff, False, bAddDuplicates)
    End Function

    ''' <summary>
    ''' Lines, in the input's SRS and with its fields, from each point to its nearest other point
    ''' (bNearestOnly) or to every other point within dCutOff; without bBothWays a pair is written
    ''' once, from the point read first.
    ''' </summary>
    Private Function ConnectPoints(ByVal oInDS As DatasetHandle, ByVal sOutFName As String, ByVal dCutOff As Double,
                                   ByVal bNearestOnly As Boolean, ByVal bBothWays As Boolean) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As List(Of Double()) = ReadPointFeatures(oInDS, oFeatures)
        Dim oTree As KdTree(Of Integer) = BuildPointTree(oPoints)
        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, oInDS.ActiveLayer.GetSpatialRef())
        If oOutDS IsNot Nothing Then
            oOutDS.CopyFields(oInDS)
            For i As Integer = 0 To oPoints.Count - 1
                ' The nearest answer is the point itself, unless another point shares its place.
                Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(oPoints(i), If(bNearestOnly, 2, oPoints.Count))
                While oNear.MoveNext() AndAlso oNear.Distance <= dCutOff
                    Dim j As Integer = oNear.CurrentItem
                    If j = i Then Continue While
                    If bBothWays OrElse i < j Then WriteVector(oOutDS, oFeatures(i), oPoints(i), oPoints(j))
                    If bNearestOnly Then Exit While
                End While
            Next
        End If
        DisposeAll(oFeatures)
        Return oOutDS
    End Function

    ''' <summary>
    ''' Chains unordered points into polylines with segments no longer than dMaxGap: from each end
    ''' point (one neighbour at most), then from the points left (rings), the chain steps to the
    ''' nearest unused neighbour on both sides. A chain of three or more points whose ends are
    ''' neighbours is closed. bAvoidLoops drops a neighbour C of P when a nearer neighbour D of P is
    ''' closer to C than P is: D is their common predecessor in the direction away from P, and a
    ''' link P-C past it would make a loop.
    ''' </summary>
    Public Function ConnectUnstructuredPoints(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                              ByVal dMaxGap As Double, ByVal bAvoidLoops As Boolean) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As List(Of Double()) = ReadPointFeatures(oInDS, oFeatures)
        DisposeAll(oFeatures)
        Dim n As Integer = oPoints.Count
        Dim oTree As KdTree(Of Integer) = BuildPointTree(oPoints)
        Dim oMetric As New DistanceMetric()

        ' The neighbours of each point within dMaxGap, nearest first.
        Dim oNext(n - 1) As List(Of Integer)
        For i As Integer = 0 To n - 1
            Dim oAll As New List(Of Integer)
            Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(oPoints(i), n)
            While oNear.MoveNext() AndAlso oNear.Distance <= dMaxGap
                If oNear.CurrentItem <> i Then oAll.Add(oNear.CurrentItem)
            End While
            oNext(i) = oAll
            If bAvoidLoops Then
                oNext(i) = New List(Of Integer)
                For Each c As Integer In oAll
                    Dim dPC As Double = oMetric.Distance(oPoints(i), oPoints(c))
                    Dim bShadowed As Boolean = False
                    For Each d As Integer In oAll
                        If oMetric.Distance(oPoints(i), oPoints(d)) < dPC AndAlso oMetric.Distance(oPoints(d), oPoints(c)) < dPC Then bShadowed = True
                    Next
                    If Not bShadowed Then oNext(i).Add(c)
                Next
            End If
        Next

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, oInDS.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        Dim bUsed(n - 1) As Boolean
        Dim oStarts As New List(Of Integer)
        For i As Integer = 0 To n - 1
            If oNext(i).Count <= 1 Then oStarts.Add(i)
        Next
        For i As Integer = 0 To n - 1
            If oNext(i).Count > 1 Then oStarts.Add(i)
        Next
        For Each s As Integer In oStarts
            If bUsed(s) Then Continue For
            bUsed(s) = True
            Dim oChain As New List(Of Integer) From {s}
            ExtendChain(oChain, oNext, bUsed)
            oChain.Reverse()
            ExtendChain(oChain, oNext, bUsed)
            oChain.Reverse()
            If oChain.Count < 2 Then Continue For
            If oChain.Count > 2 AndAlso oNext(oChain(oChain.Count - 1)).Contains(oChain(0)) Then oChain.Add(oChain(0))
            Using oLine As New Geometry(wkbGeometryType.wkbLineString)
                For Each k As Integer In oChain
                    oLine.AddPoint_2D(oPoints(k)(0), oPoints(k)(1))
                Next
                FeatureGenerator.WriteGeneratedFeature(oOutDS, oLine, Nothing)
            End Using
        Next
        Return oOutDS
    End Function

    ''' <summary>
    ''' Builds Thiessen (Voronoi) polygons of the points, one per point in reading order. The cells
    ''' are cut to the points' extent widened by dBufferDistance (layer units) on every side.
    ''' bAttributes copies the point attributes. A feature that is not a point stands by its
    ''' centroid; of points sharing one place only one gets the cell.
    ''' </summary>
    Public Function BuildThiessen(ByVal oInDS As DatasetHandle, ByVal sOutFName As String,
                                  ByVal dBufferDistance As Double, ByVal bAttributes As Boolean) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As List(Of Double()) = ReadPointFeatures(oInDS, oFeatures)
        If oPoints.Count = 0 Then Return Nothing

        Dim dMinX As Double = oPoints.Min(Function(p) p(0)) - dBufferDistance
        Dim dMaxX As Double = oPoints.Max(Function(p) p(0)) + dBufferDistance
        Dim dMinY As Double = oPoints.Min(Function(p) p(1)) - dBufferDistance
        Dim dMaxY As Double = oPoints.Max(Function(p) p(1)) + dBufferDistance
        ' Points on one line leave a side of zero length: give it half the other side's on each side.
        If dMaxY = dMinY Then dMinY -= (dMaxX - dMinX) / 2 : dMaxY += (dMaxX - dMinX) / 2
        If dMaxX = dMinX Then dMinX -= (dMaxY - dMinY) / 2 : dMaxX += (dMaxY - dMinY) / 2
        Dim oFrame As New Geometry(wkbGeometryType.wkbPolygon)
        Dim oRing As New Geometry(wkbGeometryType.wkbLinearRing)
        oRing.AddPoint_2D(dMinX, dMinY) : oRing.AddPoint_2D(dMaxX, dMinY) : oRing.AddPoint_2D(dMaxX, dMaxY)
        oRing.AddPoint_2D(dMinX, dMaxY) : oRing.AddPoint_2D(dMinX, dMinY)
        oFrame.AddGeometryDirectly(oRing)

        Dim oSites As New Geometry(wkbGeometryType.wkbMultiPoint)
        For Each p As Double() In oPoints
            Dim oSite As New Geometry(wkbGeometryType.wkbPoint)
            oSite.AddPoint_2D(p(0), p(1))
            oSites.AddGeometryDirectly(oSite)
        Next
        Dim oTree As KdTree(Of Integer) = BuildPointTree(oPoints)
        Dim oCellOf(oPoints.Count - 1) As Geometry
        Using oCells As Geometry = oSites.VoronoiDiagram(0, 0, oFrame)
            For i As Integer = 0 To oCells.GetGeometryCount() - 1
                Dim oCell As Geometry = oCells.GetGeometryRef(i).Intersection(oFrame)
                If oCell Is Nothing OrElse oCell.Area() <= 0 Then Continue For
                ' Every inner point of a Voronoi cell lies nearest to the cell's own point.
                Using oInner As Geometry = oCell.PointOnSurface()
                    Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(New Double() {oInner.GetX(0), oInner.GetY(0)}, 1)
                    If oNear.MoveNext() Then oCellOf(oNear.CurrentItem) = oCell
                End Using
            Next
        End Using

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, oInDS.ActiveLayer.GetSpatialRef())
        If oOutDS IsNot Nothing Then
            If bAttributes Then oOutDS.CopyFields(oInDS)
            For i As Integer = 0 To oPoints.Count - 1
                If oCellOf(i) Is Nothing Then Continue For
                FeatureGenerator.WriteGeneratedFeature(oOutDS, oCellOf(i), If(bAttributes, oFeatures(i), Nothing))
            Next
        End If
        DisposeAll(oFeatures)
        Return oOutDS
    End Function

    ''' <summary>
    ''' Builds one convex hull polygon around all the features. Nothing (and no output) when the
    ''' hull is no polygon: fewer than three points off one line.
    ''' </summary>
    Public Function ConvexHull(ByVal oInDS As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Dim oHull As Geometry
        Using oAll As New Geometry(wkbGeometryType.wkbGeometryCollection)
            oInDS.ActiveLayer.ResetReading()
            Dim f As Feature = oInDS.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                If f.GetGeometryRef() IsNot Nothing Then oAll.AddGeometry(f.GetGeometryRef())
                f.Dispose()
                f = oInDS.ActiveLayer.GetNextFeature()
            End While
            oHull = oAll.ConvexHull()
        End Using
        If oHull Is Nothing OrElse oHull.Area() <= 0 Then Return Nothing
        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPolygon, oInDS.ActiveLayer.GetSpatialRef())
        If oOutDS IsNot Nothing Then FeatureGenerator.WriteGeneratedFeature(oOutDS, oHull, Nothing)
        Return oOutDS
    End Function

    ''' <summary>
    ''' The features of the layer that have a geometry, in reading order (kept open in oFeatures),
    ''' and the X, Y of each: the point itself, or the centroid of another geometry.
    ''' </summary>
    Friend Function ReadPointFeatures(ByVal oInDS As DatasetHandle, ByVal oFeatures As List(Of Feature)) As List(Of Double())
        Dim oPoints As New List(Of Double())
        oInDS.ActiveLayer.ResetReading()
        Dim f As Feature = oInDS.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Using c As Geometry = g.Centroid()
                    oPoints.Add(New Double() {c.GetX(0), c.GetY(0)})
                End Using
                oFeatures.Add(f)
            Else
                f.Dispose()
            End If
            f = oInDS.ActiveLayer.GetNextFeature()
        End While
        Return oPoints
    End Function

    ''' <summary>
    ''' A 2D KdTree of the points, each under its index.
    ''' </summary>
    Friend Function BuildPointTree(ByVal oPoints As List(Of Double())) As KdTree(Of Integer)
        Dim oTree As New KdTree(Of Integer)(2)
        For i As Integer = 0 To oPoints.Count - 1
            oTree.Insert(oPoints(i), i)
        Next
        Return oTree
    End Function

    Private Sub WriteVector(ByVal oOutDS As DatasetHandle, ByVal oFrom As Feature, ByVal p As Double(), ByVal q As Double())
        Using oLine As New Geometry(wkbGeometryType.wkbLineString)
            oLine.AddPoint_2D(p(0), p(1))
            oLine.AddPoint_2D(q(0), q(1))
            FeatureGenerator.WriteGeneratedFeature(oOutDS, oLine, oFrom)
        End Using
    End Sub

    ''' <summary>
    ''' Adds to the chain's last point its nearest unused neighbour, as long as there is one.
    ''' </summary>
    Private Sub ExtendChain(ByVal oChain As List(Of Integer), ByVal oNext As List(Of Integer)(), ByVal bUsed As Boolean())
        Do
            Dim iNext As Integer = -1
            For Each c As Integer In oNext(oChain(oChain.Count - 1))
                If Not bUsed(c) Then
                    iNext = c
                    Exit For
                End If
            Next
            If iNext < 0 Then Return
            bUsed(iNext) = True
            oChain.Add(iNext)
        Loop
    End Sub

    Private Sub DisposeAll(ByVal oFeatures As List(Of Feature))
        For Each f As Feature In oFeatures
            f.Dispose()
        Next
        oFeatures.Clear()
    End Sub

End Module
End Namespace
