Option Strict On

Imports System.IO.Compression
Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Extensions of the files that make up one shapefile, besides the .shp itself.
    ''' </summary>
    Private ReadOnly ShapefileParts As String() = {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".fbn", ".fbx",
                                                   ".ain", ".aih", ".atx", ".ixs", ".mxs", ".qix", ".qpj", ".shp.xml"}

    ''' <summary>
    ''' Zips the shapefile's component files (same folder and name, the extensions above) into
    ''' sOutFName, which is replaced when it exists. sFunction and sModule name the caller in the log
    ''' (the entry passes ""). Returns False when there is no .shp to zip; the entry ignores the result.
    ''' </summary>
    Public Function ZipShapefile(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sFunction As String,
                                 ByVal sModule As String) As Boolean
        Dim sShp As String = sInDatasetName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim sOut As String = sOutFName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim sStem As String = IO.Path.GetFileNameWithoutExtension(sShp)
        Dim sDir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(sShp))
        Dim parts As List(Of String) = IO.Directory.GetFiles(sDir).Where(
            Function(f) ShapefileParts.Any(Function(e) String.Equals(IO.Path.GetFileName(f), sStem & e, StringComparison.OrdinalIgnoreCase))).ToList()
        If Not parts.Any(Function(f) String.Equals(IO.Path.GetExtension(f), ".shp", StringComparison.OrdinalIgnoreCase)) Then
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(62125) & sShp, sFunction & sModule, False)
            Return False
        End If
        If IO.File.Exists(sOut) Then IO.File.Delete(sOut)
        Using zip As ZipArchive = ZipFile.Open(sOut, ZipArchiveMode.Create)
            For Each sFile As String In parts
                zip.CreateEntryFromFile(sFile, IO.Path.GetFileName(sFile))
            Next
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Creates an empty file geodatabase sFileGDBName.gdb in the folder sOutWorkspaceName with OGR's
    ''' OpenFileGDB driver. As the wizard does, whatever follows ".gdb" in the name is dropped. False
    ''' when the name is empty, the geodatabase already exists or OGR refuses.
    ''' </summary>
    Public Function CreateFileGdb(ByVal sOutWorkspaceName As String, ByVal sFileGDBName As String) As Boolean
        Dim sName As String = sFileGDBName.Trim()
        Dim k As Integer = sName.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
        If k >= 0 Then sName = sName.Substring(0, k)
        If sName.Length = 0 Then Return False
        Dim sPath As String = IO.Path.Combine(sOutWorkspaceName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar), sName & ".gdb")
        If IO.Directory.Exists(sPath) OrElse IO.File.Exists(sPath) Then Return False
        EnvironmentSetup.InitializeEnvironment()
        Dim ds As DataSource = Ogr.GetDriverByName("OpenFileGDB").CreateDataSource(sPath, New String() {})
        If ds Is Nothing Then Return False
        ds.Dispose()
        Return IO.Directory.Exists(sPath)
    End Function

    ''' <summary>
    ''' Copies the features matching the attribute where-clause (OGR SQL; empty selects all) with
    ''' their fields to sOutFName. The entry passes False as bOption, the only value any caller
    ''' passes; it changes nothing. An invalid clause raises OGR's error before the output is made.
    ''' </summary>
    Public Function SelectFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sSQLExpression As String, ByVal sFunction As String, ByVal sModule As String,
                                   ByVal bOption As Boolean) As DatasetHandle
        dsIn.ActiveLayer.SetAttributeFilter(If(String.IsNullOrWhiteSpace(sSQLExpression), Nothing, sSQLExpression))
        Try
            Return CopyWithGeometryChange(dsIn, sOutFName, dsIn.ActiveLayer.GetGeomType(), dsIn.ActiveLayer.GetSpatialRef(), Function(g) g)
        Finally
            dsIn.ActiveLayer.SetAttributeFilter(Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Reprojects the dataset to the spatial reference of dsRef. Nothing when either dataset has no
    ''' spatial reference.
    ''' </summary>
    Public Function ProjectDataset(ByVal dsIn As DatasetHandle, ByVal dsRef As DatasetHandle,
                                   ByVal sOutFName As String, ByVal sFunction As String, ByVal sModule As String) As DatasetHandle
        Dim oFrom As SpatialReference = dsIn.ActiveLayer.GetSpatialRef()
        Dim oTo As SpatialReference = dsRef.ActiveLayer.GetSpatialRef()
        If oFrom Is Nothing OrElse oTo Is Nothing Then Return Nothing
        Dim ct As New CoordinateTransformation(oFrom, oTo)
        Return CopyWithGeometryChange(dsIn, sOutFName, dsIn.ActiveLayer.GetGeomType(), oTo,
            Function(g)
                g.Transform(ct)
                Return g
            End Function)
    End Function

    ''' <summary>
    ''' Buffers each feature by dBufferDistance, or, when that is 0 and sBufferField is given, by the
    ''' feature's value of that field (the wizard checks the field only when no distance is typed).
    ''' bDissolve merges the buffers of features that share the values of the dissolve fields
    ''' ("f1(5274)f2(5274)...", all into one without fields); the output then holds those fields and
    ''' one field per statistics entry "field(7802)rule(5274)...": rules "MEAN" (or 52241) mean,
    ''' 52252 sum, "COUNT" (or 52234) count of set values, 53673 first and 53688 last value; named
    ''' MEAN_, SUM_, COUNT_, FIRST_, LAST_ and the field. Without dissolve every field is copied.
    ''' bCreateMultipart keeps a multipart buffer as one feature, otherwise each part is a feature.
    ''' Nothing when the buffer field is not a field of the layer.
    ''' </summary>
    Public Function BufferFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                                   ByVal dBufferDistance As Double, ByVal sBufferField As String,
                                   ByVal bDissolve As Boolean, ByVal sDissolveFields As String,
                                   ByVal sStatisticsFields As String, ByVal bCreateMultipart As Boolean) As DatasetHandle
        Dim lyr As Layer = dsIn.ActiveLayer
        Dim iDistance As Integer = -1
        If dBufferDistance = 0 AndAlso Not String.IsNullOrWhiteSpace(sBufferField) Then
            iDistance = lyr.FindFieldIndex(sBufferField.Trim(), 0)
            If iDistance < 0 Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55204) & sBufferField, StringDecoder.Decode(1005), False)
                Return Nothing
            End If
        End If
        ' Buffers in reading order, each with its feature, grouped by the dissolve key.
        Dim groups As New Dictionary(Of String, List(Of KeyValuePair(Of Feature, Geometry)))
        Dim keys As New List(Of String)
        Dim dissolveFields As List(Of String) = UpdateRuleParser.ParseFieldList(dsIn, If(bDissolve, sDissolveFields, ""), StringDecoder.Decode(5274))
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                Dim b As Geometry = g.Buffer(If(iDistance >= 0, f.GetFieldAsDouble(iDistance), dBufferDistance), 30)
                If b IsNot Nothing AndAlso Not b.IsEmpty() Then
                    Dim sKey As String = If(bDissolve, String.Join(ChrW(0), dissolveFields.Select(Function(s) f.GetFieldAsString(s))), CStr(keys.Count))
                    If Not groups.ContainsKey(sKey) Then
                        groups(sKey) = New List(Of KeyValuePair(Of Feature, Geometry))
                        keys.Add(sKey)
                    End If
                    groups(sKey).Add(New KeyValuePair(Of Feature, Geometry)(f, b))
                End If
            End If
            f = lyr.GetNextFeature()
        End While

        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, If(bCreateMultipart, wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbPolygon), lyr.GetSpatialRef())
        If hOut Is Nothing Then Return Nothing
        Dim stats As New List(Of Tuple(Of Integer, String, Integer))   ' source field, rule, output field
        If bDissolve Then
            For Each sField As String In dissolveFields
                hOut.ActiveLayer.CreateField(lyr.GetLayerDefn().GetFieldDefn(lyr.FindFieldIndex(sField, 1)), 1)
            Next
            For Each s As Tuple(Of Integer, String, String) In BufferStatistics(lyr, sStatisticsFields)
                stats.Add(Tuple.Create(s.Item1, s.Item2, AddBufferStatisticField(hOut, lyr, s)))
            Next
        Else
            hOut.CopyFields(dsIn)
        End If

        For Each sKey As String In keys
            Dim members As List(Of KeyValuePair(Of Feature, Geometry)) = groups(sKey)
            Dim shape As Geometry = members(0).Value
            If members.Count > 1 Then
                Dim all As New Geometry(wkbGeometryType.wkbMultiPolygon)
                For Each m As KeyValuePair(Of Feature, Geometry) In members
                    If Ogr.GT_Flatten(m.Value.GetGeometryType()) = wkbGeometryType.wkbMultiPolygon Then
                        For i As Integer = 0 To m.Value.GetGeometryCount() - 1
                            all.AddGeometry(m.Value.GetGeometryRef(i))
                        Next
                    Else
                        all.AddGeometry(m.Value)
                    End If
                Next
                shape = all.UnionCascaded()
            End If
            Dim pieces As New List(Of Geometry)
            If bCreateMultipart Then
                pieces.Add(Ogr.ForceToMultiPolygon(shape))
            ElseIf Ogr.GT_Flatten(shape.GetGeometryType()) = wkbGeometryType.wkbMultiPolygon Then
                For i As Integer = 0 To shape.GetGeometryCount() - 1
                    pieces.Add(shape.GetGeometryRef(i).Clone())
                Next
            Else
                pieces.Add(shape)
            End If
            For Each piece As Geometry In pieces
                Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                    o.SetGeometry(piece)
                    If bDissolve Then
                        Dim first As Feature = members(0).Key
                        For Each sField As String In dissolveFields
                            If first.IsFieldSetAndNotNull(first.GetFieldIndex(sField)) Then o.SetField(sField, first.GetFieldAsString(sField))
                        Next
                        For Each s As Tuple(Of Integer, String, Integer) In stats
                            SetBufferStatistic(o, s.Item3, s.Item2, members.Select(Function(m) m.Key).Where(Function(m) m.IsFieldSetAndNotNull(s.Item1)).ToList(), s.Item1)
                        Next
                    Else
                        DatasetHandle.CopyAttributes(members(0).Key, o)
                    End If
                    hOut.ActiveLayer.CreateFeature(o)
                End Using
            Next
        Next
        Return hOut
    End Function

    ''' <summary>
    ''' The statistics entries "field(7802)rule(5274)..." that name a field of lyr and a known rule
    ''' (BufferStatisticName): the source field's index, the rule's name and the output field's
    ''' name (rule_field).
    ''' </summary>
    Friend Function BufferStatistics(ByVal lyr As Layer, ByVal sStatisticsFields As String) As List(Of Tuple(Of Integer, String, String))
        Dim stats As New List(Of Tuple(Of Integer, String, String))
        For Each sEntry As String In UpdateRuleParser.SplitList(sStatisticsFields, StringDecoder.Decode(5274))
            Dim parts As String() = sEntry.Split(New String() {StringDecoder.Decode(7802)}, StringSplitOptions.None)
            Dim iField As Integer = lyr.FindFieldIndex(parts(0).Trim(), 0)
            Dim sRule As String = If(parts.Length > 1, BufferStatisticName(parts(1).Trim()), Nothing)
            If iField >= 0 AndAlso sRule IsNot Nothing Then stats.Add(Tuple.Create(iField, sRule, sRule & "_" & lyr.GetLayerDefn().GetFieldDefn(iField).GetName()))
        Next
        Return stats
    End Function

    ''' <summary>
    ''' Adds the output field of a statistic (BufferStatistics) and returns its index: an integer
    ''' for COUNT, a real for MEAN and SUM, else the source field's type.
    ''' </summary>
    Friend Function AddBufferStatisticField(ByVal hOut As DatasetHandle, ByVal lyr As Layer, ByVal s As Tuple(Of Integer, String, String)) As Integer
        Dim eType As FieldType = If(s.Item2 = "COUNT", FieldType.OFTInteger, If(s.Item2 = "MEAN" OrElse s.Item2 = "SUM", FieldType.OFTReal, lyr.GetLayerDefn().GetFieldDefn(s.Item1).GetFieldType()))
        hOut.ActiveLayer.CreateField(New FieldDefn(s.Item3, eType), 1)
        Return hOut.ActiveLayer.GetLayerDefn().GetFieldCount() - 1
    End Function

    ''' <summary>
    ''' Output name prefix of a buffer statistics rule as the buffer wizard passes it; Nothing for an
    ''' unknown rule.
    ''' </summary>
    Friend Function BufferStatisticName(ByVal sRule As String) As String
        If sRule = "MEAN" OrElse sRule = StringDecoder.Decode(52241) Then Return "MEAN"
        If sRule = "COUNT" OrElse sRule = StringDecoder.Decode(52234) Then Return "COUNT"
        If sRule = StringDecoder.Decode(52252) Then Return "SUM"
        If sRule = StringDecoder.Decode(53673) Then Return "FIRST"
        If sRule = StringDecoder.Decode(53688) Then Return "LAST"
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets output field iOut from the set values of field iField in the dissolved features.
    ''' </summary>
    Friend Sub SetBufferStatistic(ByVal o As Feature, ByVal iOut As Integer, ByVal sRule As String, ByVal values As List(Of Feature), ByVal iField As Integer)
        If sRule = "COUNT" Then
            o.SetField(iOut, values.Count)
        ElseIf values.Count = 0 Then
            Return
        ElseIf sRule = "MEAN" Then
            o.SetField(iOut, values.Average(Function(v) v.GetFieldAsDouble(iField)))
        ElseIf sRule = "SUM" Then
            o.SetField(iOut, values.Sum(Function(v) v.GetFieldAsDouble(iField)))
        Else
            o.SetField(iOut, If(sRule = "FIRST", values.First(), values.Last()).GetFieldAsString(iField))
        End If
    End Sub

    ''' <summary>
    ''' Translates every geometry by dDeltaX, dDeltaY. sOption (the entry passes Decode(5281)) names
    ''' the caller in the log.
    ''' </summary>
    Public Function MoveFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String, ByVal sOption As String,
                                 ByVal dDeltaX As Double, ByVal dDeltaY As Double) As DatasetHandle
        Return CopyWithGeometryChange(dsIn, sOutFName, dsIn.ActiveLayer.GetGeomType(), dsIn.ActiveLayer.GetSpatialRef(),
            Function(g)
                MoveGeometry(g, dDeltaX, dDeltaY)
                Return g
            End Function)
    End Function

    Private Sub MoveGeometry(ByVal g As Geometry, ByVal dx As Double, ByVal dy As Double)
        If g.GetGeometryCount() > 0 Then
            For i As Integer = 0 To g.GetGeometryCount() - 1
                MoveGeometry(g.GetGeometryRef(i), dx, dy)
            Next
            Return
        End If
        Dim p(3) As Double
        For i As Integer = 0 To g.GetPointCount() - 1
            g.GetPointZM(i, p)
            If g.Is3D() <> 0 AndAlso g.IsMeasured() <> 0 Then
                g.SetPointZM(i, p(0) + dx, p(1) + dy, p(2), p(3))
            ElseIf g.Is3D() <> 0 Then
                g.SetPoint(i, p(0) + dx, p(1) + dy, p(2))
            ElseIf g.IsMeasured() <> 0 Then
                g.SetPointM(i, p(0) + dx, p(1) + dy, p(3))
            Else
                g.SetPoint_2D(i, p(0) + dx, p(1) + dy)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The FIDs of the features that match the attribute filter sExpression (OGR SQL); the layer's
    ''' filter is cleared after. An invalid filter throws OGR's error.
    ''' </summary>
    Friend Function FilteredFids(ByVal lyr As Layer, ByVal sExpression As String) As HashSet(Of Long)
        Dim fids As New HashSet(Of Long)
        Try
            lyr.SetAttributeFilter(sExpression)
            lyr.ResetReading()
            Dim f As Feature = lyr.GetNextFeature()
            While f IsNot Nothing
                fids.Add(f.GetFID())
                f.Dispose()
                f = lyr.GetNextFeature()
            End While
        Finally
            lyr.SetAttributeFilter(Nothing)
        End Try
        Return fids
    End Function

    ''' <summary>
    ''' Writes the features the layer reads (its attribute filter applies) to a new output of
    ''' geometry type eType in oSrs, with every field, each geometry passed through change (on a
    ''' copy; null geometries stay null). Nothing when the output cannot be made.
    ''' </summary>
    Friend Function CopyWithGeometryChange(ByVal dsIn As DatasetHandle, ByVal sOutFName As String, ByVal eType As wkbGeometryType,
                                            ByVal oSrs As SpatialReference, ByVal change As Func(Of Geometry, Geometry)) As DatasetHandle
        Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(sOutFName, eType, oSrs)
        If hOut Is Nothing Then Return Nothing
        hOut.CopyFields(dsIn)
        dsIn.ActiveLayer.ResetReading()
        Dim f As Feature = dsIn.ActiveLayer.GetNextFeature()
        While f IsNot Nothing
            Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                DatasetHandle.CopyAttributes(f, o)
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then
                    Using gOut As Geometry = change(g.Clone())
                        o.SetGeometry(gOut)
                    End Using
                End If
                hOut.ActiveLayer.CreateFeature(o)
            End Using
            f.Dispose()
            f = dsIn.ActiveLayer.GetNextFeature()
        End While
        Return hOut
    End Function

End Module
End Namespace
