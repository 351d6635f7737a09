Option Strict On

Imports OSGeo.OGR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Gives each point a k-means cluster id, optionally writing the cluster centres. The points
    ''' (those with a geometry) keep their fields and get CLUSTER_ID (1 to iNumClusters). The
    ''' centres start from the point farthest from the mean, then each time the point farthest
    ''' from the centres chosen; then each point goes to its nearest centre and each centre moves
    ''' to the mean of its points until nothing changes. More clusters than distinct places give
    ''' one cluster per place. sOutCentersLayer (when not blank) receives the centres with
    ''' CLUSTER_ID and N_POINTS. Nothing when iNumClusters is below 1 or there is no point.
    ''' </summary>
    Public Function PointsKMeansClusters(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                         ByVal iNumClusters As Integer, ByVal sOutCentersLayer As String) As DatasetHandle
        If iNumClusters < 1 Then Return Nothing
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As List(Of Double()) = GeoprocessingTools.ReadPointFeatures(ds, oFeatures)
        If oPoints.Count = 0 Then Return Nothing

        Dim dist As Func(Of Double(), Double(), Double) = Function(a, b) (a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2
        Dim oMean As Double() = {oPoints.Average(Function(p) p(0)), oPoints.Average(Function(p) p(1))}
        Dim oCentres As New List(Of Double()) From {oPoints.OrderByDescending(Function(p) dist(p, oMean)).First()}
        While oCentres.Count < iNumClusters
            Dim oFar As Double() = oPoints.OrderByDescending(Function(p) oCentres.Min(Function(c) dist(p, c))).First()
            If oCentres.Min(Function(c) dist(oFar, c)) = 0 Then Exit While
            oCentres.Add(oFar)
        End While

        Dim iCluster(oPoints.Count - 1) As Integer
        Dim bChanged As Boolean = True
        While bChanged
            bChanged = False
            For i As Integer = 0 To oPoints.Count - 1
                Dim p As Double() = oPoints(i)
                Dim iNearest As Integer = Enumerable.Range(0, oCentres.Count).OrderBy(Function(k) dist(p, oCentres(k))).First()
                If iNearest <> iCluster(i) Then bChanged = True
                iCluster(i) = iNearest
            Next
            For k As Integer = 0 To oCentres.Count - 1
                Dim kk As Integer = k
                Dim oMembers As List(Of Double()) = oPoints.Where(Function(p, i) iCluster(i) = kk).ToList()
                If oMembers.Count > 0 Then oCentres(k) = {oMembers.Average(Function(p) p(0)), oMembers.Average(Function(p) p(1))}
            Next
        End While

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, ds.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        oOutDS.CopyFields(ds)
        oOutDS.ActiveLayer.CreateField(New FieldDefn("CLUSTER_ID", FieldType.OFTInteger), 1)
        For i As Integer = 0 To oFeatures.Count - 1
            Using oOut As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                oOut.SetGeometry(oFeatures(i).GetGeometryRef())
                DatasetHandle.CopyAttributes(oFeatures(i), oOut)
                oOut.SetField("CLUSTER_ID", iCluster(i) + 1)
                oOutDS.ActiveLayer.CreateFeature(oOut)
            End Using
            oFeatures(i).Dispose()
        Next

        If Len(Trim(sOutCentersLayer)) > 0 Then
            Dim oCentresDS As DatasetHandle = DatasetHandle.CreateOutput(sOutCentersLayer, wkbGeometryType.wkbPoint, ds.ActiveLayer.GetSpatialRef())
            If oCentresDS Is Nothing Then
                oOutDS.ActiveLayer.Dispose()
                oOutDS.Dataset.Dispose()
                Return Nothing
            End If
            oCentresDS.ActiveLayer.CreateField(New FieldDefn("CLUSTER_ID", FieldType.OFTInteger), 1)
            oCentresDS.ActiveLayer.CreateField(New FieldDefn("N_POINTS", FieldType.OFTInteger), 1)
            For k As Integer = 0 To oCentres.Count - 1
                Using oOut As New Feature(oCentresDS.ActiveLayer.GetLayerDefn()), oPoint As New Geometry(wkbGeometryType.wkbPoint)
                    oPoint.AddPoint_2D(oCentres(k)(0), oCentres(k)(1))
                    oOut.SetGeometry(oPoint)
                    oOut.SetField("CLUSTER_ID", k + 1)
                    oOut.SetField("N_POINTS", iCluster.Count(Function(c) c = k))
                    oCentresDS.ActiveLayer.CreateFeature(oOut)
                End Using
            Next
            oCentresDS.ActiveLayer.Dispose()
            oCentresDS.Dataset.Dispose()
        End If
        Return oOutDS
    End Function

End Module
End Namespace
