Option Strict On

Imports OSGeo.OGR

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.13.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Joins each point to its iNumberNeighbours nearest points within dCutOff (0: any distance).
    ''' Points at the same place are not joined. Each line runs from a point to its neighbour and
    ''' carries the start point's fields, FROM_FID and TO_FID. A pair found from both of its points
    ''' is written once, from the point read first, unless bAddDuplicates also keeps the line back.
    ''' </summary>
    Public Function ConnectPoints(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal iNumberNeighbours As Integer, ByVal dCutOff As Double,
                                  ByVal bAddDuplicates As Boolean) As DatasetHandle
        Dim oFeatures As New List(Of Feature)
        Dim oPoints As New List(Of Double())
        Dim oTree As New KdTree(Of Integer)(2)
        pInDataset.ActiveLayer.ResetReading()
        Dim f As Feature = pInDataset.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim p As Double() = {g.GetX(0), g.GetY(0)}
                oTree.Insert(p, oPoints.Count)
                oPoints.Add(p)
                oFeatures.Add(f)
            Else
                f.Dispose()
            End If
            f = pInDataset.ActiveLayer.GetNextFeature()
        End While

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbLineString, pInDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDataset)
        hOut.ActiveLayer.CreateField(New FieldDefn("FROM_FID", FieldType.OFTInteger), 1)
        hOut.ActiveLayer.CreateField(New FieldDefn("TO_FID", FieldType.OFTInteger), 1)
        Dim oWritten As New HashSet(Of Long)
        For i As Integer = 0 To oPoints.Count - 1
            Dim iFound As Integer = 0
            Dim nn As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(oPoints(i), oPoints.Count, If(dCutOff > 0, dCutOff, -1))
            While iFound < iNumberNeighbours AndAlso nn.MoveNext()
                Dim j As Integer = nn.CurrentItem
                If j = i OrElse nn.Distance = 0 Then Continue While
                iFound += 1
                ' The pair's key is the same from both ends.
                If Not oWritten.Add(CLng(Math.Min(i, j)) * oPoints.Count + Math.Max(i, j)) AndAlso Not bAddDuplicates Then Continue While
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), oLine As New Geometry(wkbGeometryType.wkbLineString)
                    oLine.AddPoint_2D(oPoints(i)(0), oPoints(i)(1))
                    oLine.AddPoint_2D(oPoints(j)(0), oPoints(j)(1))
                    o.SetGeometry(oLine)
                    DatasetHandle.CopyAttributes(oFeatures(i), o)
                    o.SetField("FROM_FID", CInt(oFeatures(i).GetFID()))
                    o.SetField("TO_FID", CInt(oFeatures(j).GetFID()))
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            End While
        Next
        oFeatures.ForEach(Sub(o) o.Dispose())
        Return hOut
    End Function

    ''' <summary>
    ''' Places points along each part of every line at 0, dStationDistance, 2 * dStationDistance ...
    ''' up to its length. Each point carries its line's fields and STATION, its distance along the
    ''' part. A distance that is not above 0 is logged under sOption (the step's name) and nothing
    ''' is written.
    ''' </summary>
    Public Function StationPoints(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal dStationDistance As Double, ByVal sOption As String) As DatasetHandle
        If Not dStationDistance > 0 Then
            GeneralConstants.WriteToLogFile("Station distance must be greater than 0.", sOption, False)
            Return Nothing
        End If
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, wkbGeometryType.wkbPoint, pInDataset.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(pInDataset)
        hOut.ActiveLayer.CreateField(New FieldDefn("STATION", FieldType.OFTReal), 1)
        pInDataset.ActiveLayer.ResetReading()
        Dim f As Feature = pInDataset.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                For iPart As Integer = 0 To Math.Max(g.GetGeometryCount(), 1) - 1
                    Dim oPart As Geometry = If(g.GetGeometryCount() > 0, g.GetGeometryRef(iPart), g)
                    Dim dLength As Double = oPart.Length()
                    ' A station that rounding puts just past the end still counts as the end.
                    For k As Long = 0 To CLng(Math.Floor(dLength / dStationDistance + 0.000000001))
                        Dim dStation As Double = Math.Min(k * dStationDistance, dLength)
                        Using o As New Feature(hOut.ActiveLayer.GetLayerDefn()), oPoint As Geometry = oPart.Value(dStation)
                            o.SetGeometry(oPoint)
                            DatasetHandle.CopyAttributes(f, o)
                            o.SetField("STATION", dStation)
                            hOut.ActiveLayer.CreateFeature(o)
                        End Using
                    Next
                Next
            End If
            f.Dispose()
            f = pInDataset.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

End Module
End Namespace
