Option Strict On

Imports OSGeo.OGR

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Converts the MapInfo dataset to sOutFName (see CopyByGeometryKind).
    ''' </summary>
    Public Function ConvertMapInfo(ByVal dsIn As DatasetHandle, ByVal sOutFName As String) As Boolean
        Return CopyByGeometryKind(dsIn, sOutFName)
    End Function

    ''' <summary>
    ''' Converts the DXF file (its entities layer, read by OGR's DXF driver) to sOutFName (see
    ''' CopyByGeometryKind). False when the file cannot be opened.
    ''' </summary>
    Public Function ConvertDxf(ByVal sInCADFileName As String, ByVal sOutFName As String) As Boolean
        Dim dsIn As DatasetHandle = DatasetHandle.OpenDataset(sInCADFileName, "")
        If dsIn Is Nothing Then Return False
        Try
            Return CopyByGeometryKind(dsIn, sOutFName)
        Finally
            dsIn.ActiveLayer.Dispose()
            dsIn.Dataset.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copies a layer that may mix points, lines and polygons (MapInfo and DXF layers do) into
    ''' outputs of one geometry kind each, with all fields. Collections are split into their members.
    ''' A layer of one kind is written to sOutFName; several kinds go to sOutFName's layer or file
    ''' name followed by "_point", "_line", "_polygon" (inside a container, "x.gpkg" or "x.gdb",
    ''' as its layers). Points stay single points unless a multipoint occurs; lines and polygons are
    ''' written as multi geometries, 3D when any member is. Features without geometry are kept only
    ''' in a layer that has nothing else. False when an output cannot be made.
    ''' </summary>
    Private Function CopyByGeometryKind(ByVal dsIn As DatasetHandle, ByVal sOutFName As String) As Boolean
        Dim kinds As New Dictionary(Of String, List(Of KeyValuePair(Of Feature, Geometry)))
        Dim lyr As Layer = dsIn.ActiveLayer
        lyr.ResetReading()
        Dim f As Feature = lyr.GetNextFeature()
        While f IsNot Nothing
            AddByGeometryKind(kinds, f, f.GetGeometryRef())
            f = lyr.GetNextFeature()
        End While
        If kinds.Count > 1 Then kinds.Remove("")
        If kinds.Count = 0 Then kinds("") = New List(Of KeyValuePair(Of Feature, Geometry))
        For Each kind As KeyValuePair(Of String, List(Of KeyValuePair(Of Feature, Geometry))) In kinds
            Dim eType As wkbGeometryType = wkbGeometryType.wkbNone
            Select Case kind.Key
                Case "point"
                    eType = If(kind.Value.All(Function(m) Ogr.GT_Flatten(m.Value.GetGeometryType()) = wkbGeometryType.wkbPoint),
                               wkbGeometryType.wkbPoint, wkbGeometryType.wkbMultiPoint)
                Case "line" : eType = wkbGeometryType.wkbMultiLineString
                Case "polygon" : eType = wkbGeometryType.wkbMultiPolygon
            End Select
            If kind.Value.Any(Function(m) m.Value.Is3D() <> 0) Then eType = Ogr.GT_SetZ(eType)
            Dim hOut As DatasetHandle = DatasetHandle.CreateOutput(If(kinds.Count = 1, sOutFName, KindOutputName(sOutFName, kind.Key)), eType, lyr.GetSpatialRef())
            If hOut Is Nothing Then Return False
            Try
                hOut.CopyFields(dsIn)
                For Each m As KeyValuePair(Of Feature, Geometry) In kind.Value
                    Using o As New Feature(hOut.ActiveLayer.GetLayerDefn())
                        DatasetHandle.CopyAttributes(m.Key, o)
                        If m.Value IsNot Nothing Then o.SetGeometry(Ogr.ForceTo(m.Value, eType))
                        hOut.ActiveLayer.CreateFeature(o)
                    End Using
                Next
            Finally
                hOut.ActiveLayer.Dispose()
                hOut.Dataset.Dispose()
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' Files the feature under the kind of g: "point", "line", "polygon", or "" without geometry;
    ''' each member of a collection is filed on its own.
    ''' </summary>
    Private Sub AddByGeometryKind(ByVal kinds As Dictionary(Of String, List(Of KeyValuePair(Of Feature, Geometry))), ByVal f As Feature, ByVal g As Geometry)
        Dim sKind As String = ""
        If g IsNot Nothing AndAlso Not g.IsEmpty() Then
            Dim eFlat As wkbGeometryType = Ogr.GT_Flatten(g.GetGeometryType())
            If eFlat = wkbGeometryType.wkbGeometryCollection Then
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    AddByGeometryKind(kinds, f, g.GetGeometryRef(i))
                Next
                Return
            End If
            Select Case g.GetDimension()
                Case 0 : sKind = "point"
                Case 1 : sKind = "line"
                Case Else : sKind = "polygon"
            End Select
        Else
            g = Nothing
        End If
        If Not kinds.ContainsKey(sKind) Then kinds(sKind) = New List(Of KeyValuePair(Of Feature, Geometry))
        kinds(sKind).Add(New KeyValuePair(Of Feature, Geometry)(f, g))
    End Sub

    ''' <summary>
    ''' sOutFName with "_" and the kind added to its layer name: "x.gdb" gives "x.gdb\x_line",
    ''' "x.gdb\roads" gives "x.gdb\roads_line" and "a.shp" gives "a_line.shp".
    ''' </summary>
    Private Function KindOutputName(ByVal sOutFName As String, ByVal sKind As String) As String
        Dim sPath As String = sOutFName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim containers As String() = {".gpkg", ".gdb", ".sqlite"}
        Dim sExt As String = IO.Path.GetExtension(sPath).ToLowerInvariant()
        If containers.Contains(sExt) Then
            Return IO.Path.Combine(sPath, IO.Path.GetFileNameWithoutExtension(sPath) & "_" & sKind)
        ElseIf containers.Contains(IO.Path.GetExtension(IO.Path.GetDirectoryName(sPath)).ToLowerInvariant()) Then
            Return sPath & "_" & sKind
        End If
        Return IO.Path.Combine(IO.Path.GetDirectoryName(sPath), IO.Path.GetFileNameWithoutExtension(sPath) & "_" & sKind & sExt)
    End Function

End Module
End Namespace
