Option Strict On

Imports OSGeo.OGR

' Workers of FieldEditor that the entry points of AlneRix/CYVOVOOutRun.12.vb call.

Namespace DataAccess
Partial Module FieldEditor

    ''' <summary>
    ''' Copies the dataset with only the listed fields, in the listed order (the wizard's list holds
    ''' the fields the user kept, in the order wanted).
    ''' </summary>
    Public Function OrderFieldFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                           ByVal aOutFieldList As List(Of String)) As DatasetHandle
        Dim oDefn As FeatureDefn = srcFeatLay.ActiveLayer.GetLayerDefn()
        Dim oFields As New List(Of KeyValuePair(Of Integer, FieldDefn))
        For Each sField As String In aOutFieldList
            Dim i As Integer = oDefn.GetFieldIndex(sField)
            If i >= 0 Then oFields.Add(New KeyValuePair(Of Integer, FieldDefn)(i, oDefn.GetFieldDefn(i)))
        Next
        Return WriteFieldEditedCopy(srcFeatLay, sOutFName, oFields, "")
    End Function

    ''' <summary>
    ''' Copies the dataset with fields renamed, retyped or resized per sRedefineFieldList: entries
    ''' ending in 5274, each "old name(7802)new name(7802)type(7802)width(7802)decimals" (the
    ''' wizard's keys). The types are the wizard's list: 59400 text (also any other value), 59413
    ''' integer, 59391 real (the only one that keeps its decimals) and 59428 date. Values are carried
    ''' over as text, which OGR converts to the new type. Fields not listed, or entries naming no
    ''' field, leave the field as it is; an empty new name keeps the old one. An output left with no
    ''' field gets the integer field sConstFieldName holding each feature's FID.
    ''' </summary>
    Public Function RedefineFieldFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                              ByVal sConstFieldName As String, ByVal sRedefineFieldList As String) As DatasetHandle
        Dim redefined As New Dictionary(Of String, FieldDefinition)(StringComparer.OrdinalIgnoreCase)
        For Each sEntry As String In UpdateRuleParser.SplitList(sRedefineFieldList, StringDecoder.Decode(5274))
            Dim parts As String() = sEntry.Split(New String() {StringDecoder.Decode(7802)}, StringSplitOptions.None)
            If parts.Length < 3 Then Continue For
            Dim eType As FieldType = FieldType.OFTString
            Select Case parts(2).Trim().ToUpperInvariant()
                Case StringDecoder.Decode(59413) : eType = FieldType.OFTInteger
                Case StringDecoder.Decode(59391) : eType = FieldType.OFTReal
                Case StringDecoder.Decode(59428) : eType = FieldType.OFTDate
            End Select
            Dim iWidth As Integer = 0, iPrecision As Integer = 0
            If parts.Length > 3 Then Integer.TryParse(parts(3).Trim(), iWidth)
            If parts.Length > 4 AndAlso eType = FieldType.OFTReal Then Integer.TryParse(parts(4).Trim(), iPrecision)
            Dim sNew As String = parts(1).Trim()
            redefined(parts(0).Trim()) = New FieldDefinition(If(sNew.Length = 0, parts(0).Trim(), sNew), eType, iWidth, iPrecision)
        Next
        Dim oDefn As FeatureDefn = srcFeatLay.ActiveLayer.GetLayerDefn()
        Dim oFields As New List(Of KeyValuePair(Of Integer, FieldDefn))
        For i As Integer = 0 To oDefn.GetFieldCount() - 1
            Dim oField As FieldDefn = oDefn.GetFieldDefn(i)
            Dim r As FieldDefinition = Nothing
            If redefined.TryGetValue(oField.GetName(), r) Then
                oField = New FieldDefn(r.Name, r.Type)
                If r.Type <> FieldType.OFTDate Then oField.SetWidth(r.Width)
                oField.SetPrecision(r.Precision)
            End If
            oFields.Add(New KeyValuePair(Of Integer, FieldDefn)(i, oField))
        Next
        Return WriteFieldEditedCopy(srcFeatLay, sOutFName, oFields, sConstFieldName)
    End Function

    ''' <summary>
    ''' Copies the dataset without the listed fields. When none is left, the output gets the integer
    ''' field sConstFieldName holding each feature's FID.
    ''' </summary>
    Public Function DeleteFieldsFromFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                                 ByVal sConstFieldName As String,
                                                 ByVal aOutFieldList As List(Of String)) As DatasetHandle
        Dim oDefn As FeatureDefn = srcFeatLay.ActiveLayer.GetLayerDefn()
        Dim oFields As New List(Of KeyValuePair(Of Integer, FieldDefn))
        For i As Integer = 0 To oDefn.GetFieldCount() - 1
            Dim sName As String = oDefn.GetFieldDefn(i).GetName()
            If Not aOutFieldList.Any(Function(s) String.Equals(s, sName, StringComparison.OrdinalIgnoreCase)) Then
                oFields.Add(New KeyValuePair(Of Integer, FieldDefn)(i, oDefn.GetFieldDefn(i)))
            End If
        Next
        Return WriteFieldEditedCopy(srcFeatLay, sOutFName, oFields, sConstFieldName)
    End Function

    ''' <summary>
    ''' Writes every feature of the source to a new output of its geometry type and spatial
    ''' reference whose fields are oFields (source field index, output definition), in that order;
    ''' values go over as text, cut to a text field's width. With no field, sConstFieldName (when
    ''' given) holds the FID.
    ''' </summary>
    Private Function WriteFieldEditedCopy(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                          ByVal oFields As List(Of KeyValuePair(Of Integer, FieldDefn)),
                                          ByVal sConstFieldName As String) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, srcFeatLay.ActiveLayer.GetGeomType(), srcFeatLay.ActiveLayer.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        For Each p As KeyValuePair(Of Integer, FieldDefn) In oFields
            hOut.ActiveLayer.CreateField(p.Value, 1)
        Next
        ' Text is cut to its field's width (a shapefile would widen the field instead).
        Dim oWidths As Integer() = oFields.Select(Function(p) If(p.Value.GetFieldType() = FieldType.OFTString, p.Value.GetWidth(), 0)).ToArray()
        Dim bConst As Boolean = oFields.Count = 0 AndAlso Not String.IsNullOrEmpty(sConstFieldName)
        If bConst Then hOut.ActiveLayer.CreateField(New FieldDefn(sConstFieldName, FieldType.OFTInteger), 1)
        srcFeatLay.ActiveLayer.ResetReading()
        Dim f As Feature = srcFeatLay.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                o.SetGeometry(f.GetGeometryRef())
                For j As Integer = 0 To oFields.Count - 1
                    If Not f.IsFieldSetAndNotNull(oFields(j).Key) Then Continue For
                    Dim sValue As String = f.GetFieldAsString(oFields(j).Key)
                    If oWidths(j) > 0 AndAlso sValue.Length > oWidths(j) Then sValue = sValue.Substring(0, oWidths(j))
                    o.SetField(j, sValue)
                Next
                If bConst Then o.SetField(0, CInt(f.GetFID()))
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = srcFeatLay.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

End Module
End Namespace
