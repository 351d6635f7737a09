Option Strict On

Imports OSGeo.OGR

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Copies the listed fields of source lines onto the target lines. Each vertex of a target line
    ''' is paired with the nearest source vertex no farther than dSearchDistance; the target takes
    ''' the values of the source feature with the most paired vertices (on a tie, the smaller sum of
    ''' distances). Targets without a pair keep their own attributes only. The list (wizard: names
    ''' joined by the 5274 key; or "A;B;C") names source fields; unknown names are skipped.
    ''' </summary>
    Public Function TransferPolylineAttributes(ByVal oTargetDS As DatasetHandle, ByVal oSourceDS As DatasetHandle,
                                               ByVal sOutFName As String, ByVal dSearchDistance As Single,
                                               ByVal sTransferFields As String, ByVal sProcName As String,
                                               ByVal sModuleName As String) As DatasetHandle
        Dim oFields As List(Of String) = UpdateRuleParser.ParseFieldList(oSourceDS, sTransferFields, StringDecoder.Decode(5274))

        ' Every vertex of the source features, under its feature's index.
        Dim oSources As New List(Of Feature)
        Dim oTree As New KdTree(Of Integer)(2)
        oSourceDS.ActiveLayer.ResetReading()
        Dim f As Feature = oSourceDS.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            For Each v As Double() In Vertices(f.GetGeometryRef())
                oTree.Insert(v, oSources.Count)
            Next
            oSources.Add(f)
            f = oSourceDS.ActiveLayer.GetNextFeature()
        End While

        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oTargetDS.ActiveLayer.GetGeomType(), oTargetDS.ActiveLayer.GetSpatialRef())
        If oOutDS IsNot Nothing Then
            oOutDS.CopyFields(oTargetDS)
            AddListedFields(oOutDS, oSourceDS, oFields)
            oTargetDS.ActiveLayer.ResetReading()
            f = oTargetDS.ActiveLayer.GetNextFeature()
            While f IsNot Nothing
                Dim oVotes As New Dictionary(Of Integer, Integer)
                Dim oSums As New Dictionary(Of Integer, Double)
                If oTree.Count > 0 Then
                    For Each v As Double() In Vertices(f.GetGeometryRef())
                        Dim oNear As AlneRix.NearestNeighbour(Of Integer) = oTree.Nearest(v, 1)
                        If oNear.MoveNext() AndAlso oNear.Distance <= dSearchDistance Then
                            Dim k As Integer = oNear.CurrentItem
                            oVotes(k) = If(oVotes.ContainsKey(k), oVotes(k), 0) + 1
                            oSums(k) = If(oSums.ContainsKey(k), oSums(k), 0) + oNear.Distance
                        End If
                    Next
                End If
                Using oOut As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                    oOut.SetGeometry(f.GetGeometryRef())
                    DatasetHandle.CopyAttributes(f, oOut)
                    If oVotes.Count > 0 Then
                        Dim iBest As Integer = oVotes.Keys.OrderByDescending(Function(k) oVotes(k)).ThenBy(Function(k) oSums(k)).First()
                        CopyListedFields(oSources(iBest), oOut, oFields)
                    End If
                    oOutDS.ActiveLayer.CreateFeature(oOut)
                End Using
                f.Dispose()
                f = oTargetDS.ActiveLayer.GetNextFeature()
            End While
        End If
        For Each oSource As Feature In oSources
            oSource.Dispose()
        Next
        Return oOutDS
    End Function

    ''' <summary>
    ''' Adds to the output layer the listed fields of the source that it does not have yet.
    ''' </summary>
    Friend Sub AddListedFields(ByVal oOutDS As DatasetHandle, ByVal oSourceDS As DatasetHandle, ByVal oFields As List(Of String))
        Dim oDefn As FeatureDefn = oSourceDS.ActiveLayer.GetLayerDefn()
        For Each sField As String In oFields
            If OutputFieldIndex(oOutDS.ActiveLayer.GetLayerDefn(), sField) < 0 Then
                oOutDS.ActiveLayer.CreateField(oDefn.GetFieldDefn(oDefn.GetFieldIndex(sField)), 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the set values of the listed source fields into the output feature's fields of the
    ''' same name (or that name cut to 10 characters, as a shapefile stores it).
    ''' </summary>
    Friend Sub CopyListedFields(ByVal oSource As Feature, ByVal oTarget As Feature, ByVal oFields As List(Of String))
        For Each sField As String In oFields
            Dim i As Integer = oSource.GetFieldIndex(sField)
            Dim j As Integer = OutputFieldIndex(oTarget.GetDefnRef(), sField)
            If i >= 0 AndAlso j >= 0 AndAlso oSource.IsFieldSetAndNotNull(i) Then oTarget.SetField(j, oSource.GetFieldAsString(i))
        Next
    End Sub

    ''' <summary>
    ''' The index of field sField in oDefn, or of that name cut to 10 characters (as a shapefile
    ''' stores it); -1 when neither is there.
    ''' </summary>
    Friend Function OutputFieldIndex(ByVal oDefn As FeatureDefn, ByVal sField As String) As Integer
        Dim j As Integer = oDefn.GetFieldIndex(sField)
        If j < 0 AndAlso sField.Length > 10 Then j = oDefn.GetFieldIndex(sField.Substring(0, 10))
        Return j
    End Function

    ''' <summary>
    ''' The X, Y of every vertex of a geometry and of its parts (rings, members).
    ''' </summary>
    Friend Function Vertices(ByVal g As Geometry) As List(Of Double())
        Dim oList As New List(Of Double())
        If g Is Nothing Then Return oList
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                oList.AddRange(Vertices(g.GetGeometryRef(i)))
            Next
        Else
            For i As Integer = 0 To g.GetPointCount() - 1
                oList.Add(New Double() {g.GetX(i), g.GetY(i)})
            Next
        End If
        Return oList
    End Function

End Module
End Namespace
