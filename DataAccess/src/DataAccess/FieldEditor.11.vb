Option Strict On

Imports OSGeo.OGR

' Workers of FieldEditor that the entry points of AlneRix/CYVOVOOutRun.11.vb call.

Namespace DataAccess
Partial Module FieldEditor

    ''' <summary>
    ''' Copies the target (inDs: geometry, SRS, fields and values) with the listed fields of the
    ''' source (inSDs) added. Rows are matched by reading order: the n-th target feature takes the
    ''' values of the n-th source feature; target features past the source's last keep those fields
    ''' empty. A listed field whose name the output already has is added as name_1, name_2 ...
    ''' </summary>
    Public Function ogrCopyFields(ByVal inDs As DatasetHandle, ByVal inSDs As DatasetHandle,
                                  ByVal sOutFName As String, ByVal slFields As List(Of String)) As DatasetHandle
        Dim oOutDS As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, inDs.ActiveLayer.GetGeomType(), inDs.ActiveLayer.GetSpatialRef())
        If oOutDS Is Nothing Then Return Nothing
        oOutDS.CopyFields(inDs)

        ' Source field index -> output field index of each copied field.
        Dim oSourceDefn As FeatureDefn = inSDs.ActiveLayer.GetLayerDefn()
        Dim oCopied As New List(Of Integer())
        For Each sField As String In slFields
            Dim iSource As Integer = oSourceDefn.GetFieldIndex(sField)
            If iSource < 0 Then Continue For
            Dim oFrom As FieldDefn = oSourceDefn.GetFieldDefn(iSource)
            Dim sName As String = sField
            Dim n As Integer = 0
            While oOutDS.ActiveLayer.GetLayerDefn().GetFieldIndex(sName) >= 0
                n += 1
                sName = sField & "_" & n
            End While
            Using oNew As New FieldDefn(sName, oFrom.GetFieldType())
                oNew.SetSubType(oFrom.GetSubType())
                oNew.SetWidth(oFrom.GetWidth())
                oNew.SetPrecision(oFrom.GetPrecision())
                If oOutDS.ActiveLayer.CreateField(oNew, 1) <> 0 Then Continue For
            End Using
            oCopied.Add(New Integer() {iSource, oOutDS.ActiveLayer.GetLayerDefn().GetFieldCount() - 1})
        Next

        inDs.ActiveLayer.ResetReading()
        inSDs.ActiveLayer.ResetReading()
        Dim f As Feature = inDs.ActiveLayer.GetNextFeature()
        Dim s As Feature = inSDs.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(oOutDS.ActiveLayer.GetLayerDefn())
                o.SetGeometry(f.GetGeometryRef())
                DatasetHandle.CopyAttributes(f, o)
                If s IsNot Nothing Then
                    For Each k As Integer() In oCopied
                        If Not s.IsFieldSetAndNotNull(k(0)) Then Continue For
                        Select Case s.GetFieldType(k(0))
                            Case FieldType.OFTInteger
                                o.SetField(k(1), s.GetFieldAsInteger(k(0)))
                            Case FieldType.OFTInteger64
                                o.SetField(k(1), s.GetFieldAsInteger64(k(0)))
                            Case FieldType.OFTReal
                                o.SetField(k(1), s.GetFieldAsDouble(k(0)))
                            Case Else
                                o.SetField(k(1), s.GetFieldAsString(k(0)))
                        End Select
                    Next
                End If
                oOutDS.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = inDs.ActiveLayer.GetNextFeature()
            If s IsNot Nothing Then
                s.Dispose()
                s = inSDs.ActiveLayer.GetNextFeature()
            End If
        End While
        If s IsNot Nothing Then s.Dispose()
        Return oOutDS
    End Function

End Module
End Namespace
