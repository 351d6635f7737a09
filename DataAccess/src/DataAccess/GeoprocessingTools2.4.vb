Option Strict On

Imports OSGeo.OGR

' Workers of GeoprocessingTools2 that the entry points of AlneRix/CYVOVOOutRun.4.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools2

    ''' <summary>
    ''' Copies polygon attributes onto the lines crossing them. Each line keeps its own fields and
    ''' gets the listed transfer fields (sTransferFields, source field names) of the polygon holding
    ''' the longest part of it. The update rules (UpdateRuleParser.ParseUpdateRules of
    ''' "TGT:SRC REPLACE;TGT:SRC CONCATENATE") set a line field from a polygon field: REPLACE (also
    ''' when no method is given; a missing SRC means the same name) takes that polygon's value,
    ''' CONCATENATE appends the values of every crossed polygon, longest part first, after ";".
    ''' Lines that cross no polygon are written unchanged.
    ''' </summary>
    Public Function TransferAttributesPolygonsToPolylines(ByVal oTargetDS As DatasetHandle,
                                                          ByVal oSourceDS As DatasetHandle, ByVal sOutFName As String,
                                                          ByVal dicUpdateRules As Dictionary(Of String, String),
                                                          ByVal sTransferFields As String) As DatasetHandle
        Dim oFields As List(Of String) = UpdateRuleParser.ParseFieldList(oSourceDS, sTransferFields, StringDecoder.Decode(5274))
        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, oTargetDS.ActiveLayer.GetGeomType(), oTargetDS.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        oOutDS.CopyFields(oTargetDS)
        AttributeTransferTool.AddListedFields(oOutDS, oSourceDS, oFields)

        Dim oSourceLayer As Layer = oSourceDS.ActiveLayer
        oTargetDS.ActiveLayer.ResetReading()
        Dim f As Feature = oTargetDS.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Dim oLine As Geometry = f.GetGeometryRef()
            ' The crossed polygons, longest part of the line first.
            Dim oCrossed As New List(Of KeyValuePair(Of Double, Feature))
            If oLine IsNot Nothing Then
                oSourceLayer.SetSpatialFilter(oLine)
                oSourceLayer.ResetReading()
                Dim p As Feature = oSourceLayer.GetNextFeature()
                While p IsNot Nothing
                    If p.GetGeometryRef() IsNot Nothing AndAlso oLine.Intersects(p.GetGeometryRef()) Then
                        Using oPart As Geometry = oLine.Intersection(p.GetGeometryRef())
                            oCrossed.Add(New KeyValuePair(Of Double, Feature)(oPart.Length(), p))
                        End Using
                    Else
                        p.Dispose()
                    End If
                    p = oSourceLayer.GetNextFeature()
                End While
                oSourceLayer.SetSpatialFilter(Nothing)
            End If
            oCrossed = oCrossed.OrderByDescending(Function(kv) kv.Key).ToList()

            Using oOut As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                oOut.SetGeometry(oLine)
                DatasetHandle.CopyAttributes(f, oOut)
                If oCrossed.Count > 0 Then
                    AttributeTransferTool.CopyListedFields(oCrossed(0).Value, oOut, oFields)
                    For Each oRule As KeyValuePair(Of String, String) In dicUpdateRules
                        ApplyUpdateRule(oOut, oRule.Key, oRule.Value, oCrossed)
                    Next
                End If
                oOutDS.ActiveLayer.CreateFeature(oOut)
            End Using
            For Each kv As KeyValuePair(Of Double, Feature) In oCrossed
                kv.Value.Dispose()
            Next
            f.Dispose()
            f = oTargetDS.ActiveLayer.GetNextFeature()
        End While
        Return oOutDS
    End Function

    ''' <summary>
    ''' Sets the line field sTarget by one rule "SRC METHOD" (see TransferAttributesPolygonsToPolylines).
    ''' </summary>
    Private Sub ApplyUpdateRule(ByVal oOut As Feature, ByVal sTarget As String, ByVal sRule As String,
                                ByVal oCrossed As List(Of KeyValuePair(Of Double, Feature)))
        Dim sWords As String() = sRule.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        Dim sSource As String = If(sWords.Length > 0, sWords(0), sTarget)
        Dim bConcatenate As Boolean = sWords.Length > 1 AndAlso String.Equals(sWords(sWords.Length - 1), "CONCATENATE", StringComparison.OrdinalIgnoreCase)
        Dim iTarget As Integer = oOut.GetFieldIndex(sTarget)
        Dim iSource As Integer = oCrossed(0).Value.GetFieldIndex(sSource)
        If iTarget < 0 OrElse iSource < 0 Then Return
        If Not bConcatenate Then
            If oCrossed(0).Value.IsFieldSetAndNotNull(iSource) Then oOut.SetField(iTarget, oCrossed(0).Value.GetFieldAsString(iSource))
            Return
        End If
        Dim oValues As New List(Of String)
        If oOut.IsFieldSetAndNotNull(iTarget) Then oValues.Add(oOut.GetFieldAsString(iTarget))
        For Each kv As KeyValuePair(Of Double, Feature) In oCrossed
            If kv.Value.IsFieldSetAndNotNull(iSource) Then oValues.Add(kv.Value.GetFieldAsString(iSource))
        Next
        oOut.SetField(iTarget, String.Join(";", oValues))
    End Sub

End Module
End Namespace
