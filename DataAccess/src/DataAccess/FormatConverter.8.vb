Option Strict On

Imports OSGeo.OGR

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Writes the dataset as GML (or, for ImportFromGML, a GML dataset into the format of the output
    ''' name's extension); OGR's drivers write the formats. False when nothing could be written.
    ''' </summary>
    Public Function ToGml(ByVal pInDS As DatasetHandle, ByVal sOutFName As String) As Boolean
        Return WriteLayersByGeometryKind(New List(Of Layer) From {pInDS.ActiveLayer}, sOutFName, wkbGeometryType.wkbUnknown)
    End Function

    ''' <summary>
    ''' Converts between the dataset and OSM: an output ending in .osm is written as OSM XML (nodes, ways
    ''' and multipolygon relations, the attributes as tags, coordinates in WGS84); any other output
    ''' receives the features of every layer of the input (OGR's OSM driver reads .osm and .pbf). Only
    ''' features of the geometry type are taken ("All" by default at the entry: all of them).
    ''' </summary>
    Public Function ToOsm(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sGeometryType As String) As Boolean
        Dim eKind As wkbGeometryType = GeometryKindOfOption(sGeometryType)
        If IO.Path.GetExtension(sOutFName).Equals(".osm", StringComparison.OrdinalIgnoreCase) Then
            Return WriteOsmXml(pInDS.ActiveLayer, sOutFName.Replace("\"c, IO.Path.DirectorySeparatorChar), eKind)
        End If
        Dim pLayers As New List(Of Layer)
        For i As Integer = 0 To pInDS.Dataset.GetLayerCount() - 1
            pLayers.Add(pInDS.Dataset.GetLayerByIndex(i))
        Next
        Return WriteLayersByGeometryKind(pLayers, sOutFName, eKind)
    End Function

    ''' <summary>
    ''' Writes the dataset as GeoJSON (OGR's GeoJSON driver, by the output's .geojson/.json extension).
    ''' </summary>
    Public Function ToGeoJson(ByVal pInDS As DatasetHandle, ByVal sOutFName As String) As Boolean
        Return WriteLayersByGeometryKind(New List(Of Layer) From {pInDS.ActiveLayer}, sOutFName, wkbGeometryType.wkbUnknown)
    End Function

    ''' <summary>
    ''' Writes the features of the geometry type from a GeoJSON dataset to sOutFName ("All": every
    ''' feature, one output per geometry type when the file mixes them).
    ''' </summary>
    Public Function FromGeoJson(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sGeometryType As String) As Boolean
        Return WriteLayersByGeometryKind(New List(Of Layer) From {pInDS.ActiveLayer}, sOutFName, GeometryKindOfOption(sGeometryType))
    End Function

    ''' <summary>
    ''' The geometry type an import keeps: wkbPoint, wkbLineString or wkbPolygon for the wizards' keys
    ''' (the OSM wizard's list) or an OGR type name holding POINT, LINE or POLYGON ("Polyline",
    ''' "MultiPolygon"...); wkbUnknown (all types) for anything else, such as "All".
    ''' </summary>
    Private Function GeometryKindOfOption(ByVal sGeometryType As String) As wkbGeometryType
        Dim s As String = UCase(Trim(If(sGeometryType, "")))
        If s = StringDecoder.GetString(9993) OrElse s.Contains("POINT") Then Return wkbGeometryType.wkbPoint
        If s = StringDecoder.GetString(10008) OrElse s.Contains("LINE") Then Return wkbGeometryType.wkbLineString
        If s = StringDecoder.GetString(10046) OrElse s.Contains("POLYGON") Then Return wkbGeometryType.wkbPolygon
        Return wkbGeometryType.wkbUnknown
    End Function

    ''' <summary>
    ''' wkbPoint, wkbLineString or wkbPolygon for a single or multi geometry of that kind; wkbUnknown
    ''' for others (collections, curves).
    ''' </summary>
    Friend Function GeometryKind(ByVal eType As wkbGeometryType) As wkbGeometryType
        Select Case Ogr.GT_Flatten(eType)
            Case wkbGeometryType.wkbPoint, wkbGeometryType.wkbMultiPoint : Return wkbGeometryType.wkbPoint
            Case wkbGeometryType.wkbLineString, wkbGeometryType.wkbMultiLineString : Return wkbGeometryType.wkbLineString
            Case wkbGeometryType.wkbPolygon, wkbGeometryType.wkbMultiPolygon : Return wkbGeometryType.wkbPolygon
            Case Else : Return wkbGeometryType.wkbUnknown
        End Select
    End Function

    ''' <summary>
    ''' The kind of g (see GeometryKind) when eKind asks for it (wkbUnknown asks for all); else wkbUnknown.
    ''' </summary>
    Private Function WantedKind(ByVal g As Geometry, ByVal eKind As wkbGeometryType) As wkbGeometryType
        Dim k As wkbGeometryType = If(g Is Nothing, wkbGeometryType.wkbUnknown, GeometryKind(g.GetGeometryType()))
        Return If(eKind = wkbGeometryType.wkbUnknown OrElse k = eKind, k, wkbGeometryType.wkbUnknown)
    End Function

    ''' <summary>
    ''' Copies the features of the layers into a new output sOutFName (its format by extension, see
    ''' DatasetHandle.CreateOutput) with the fields of the layers that hold them and the first layer's
    ''' SRS. Only features of eKind are copied (every kind for wkbUnknown). A shapefile holds one
    ''' geometry type, so when the layers hold several kinds each goes to its own output, the name (or
    ''' the layer name in a container) with "_point", "_line" or "_polygon" added. Single and multi geometries of a kind share one output of the multi type.
    ''' A table or a layer without features is copied as it is. False when there is nothing of eKind or
    ''' an output cannot be created. The outputs are closed.
    ''' </summary>
    Friend Function WriteLayersByGeometryKind(ByVal pLayers As List(Of Layer), ByVal sOutFName As String, ByVal eKind As wkbGeometryType) As Boolean
        ' The kinds found, each with the layers that hold it.
        Dim kinds As New SortedDictionary(Of wkbGeometryType, List(Of Layer))
        Dim multi As New HashSet(Of wkbGeometryType)
        Dim bZ As Boolean = False
        For Each pLayer As Layer In pLayers
            pLayer.ResetReading()
            Dim f As Feature = pLayer.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = f.GetGeometryRef()
                Dim k As wkbGeometryType = WantedKind(g, eKind)
                If k <> wkbGeometryType.wkbUnknown Then
                    If Not kinds.ContainsKey(k) Then kinds(k) = New List(Of Layer)
                    If Not kinds(k).Contains(pLayer) Then kinds(k).Add(pLayer)
                    If Ogr.GT_Flatten(g.GetGeometryType()) <> k Then multi.Add(k)
                    If g.Is3D() <> 0 Then bZ = True
                End If
                f.Dispose()
                f = pLayer.GetNextFeature()
            End While
        Next
        Dim bAsIs As Boolean = kinds.Count = 0
        If bAsIs Then
            If eKind <> wkbGeometryType.wkbUnknown Then Return False
            kinds(pLayers(0).GetGeomType()) = pLayers
        End If
        For Each k As wkbGeometryType In kinds.Keys
            Dim eType As wkbGeometryType = k
            If multi.Contains(k) Then eType = Ogr.GT_GetCollection(k)
            If bZ Then eType = Ogr.GT_SetZ(eType)
            Dim sOut As String = sOutFName
            If kinds.Count > 1 Then
                Dim sSuffix As String = If(k = wkbGeometryType.wkbPoint, "_point", If(k = wkbGeometryType.wkbLineString, "_line", "_polygon"))
                Dim sExt As String = IO.Path.GetExtension(sOutFName.Substring(sOutFName.LastIndexOfAny({"\"c, "/"c}) + 1))
                sOut = sOutFName.Substring(0, sOutFName.Length - sExt.Length) & sSuffix & sExt
            End If
            Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOut, eType, pLayers(0).GetSpatialRef())
            If h Is Nothing Then Return False
            Try
                Dim oOutDefn As FeatureDefn = h.ActiveLayer.GetLayerDefn()
                For Each pLayer As Layer In kinds(k)
                    Dim oDefn As FeatureDefn = pLayer.GetLayerDefn()
                    For i As Integer = 0 To oDefn.GetFieldCount() - 1
                        If oOutDefn.GetFieldIndex(oDefn.GetFieldDefn(i).GetName()) < 0 Then h.ActiveLayer.CreateField(oDefn.GetFieldDefn(i), 1)
                    Next
                Next
                For Each pLayer As Layer In kinds(k)
                    pLayer.ResetReading()
                    Dim f As Feature = pLayer.GetNextFeature()
                    While f IsNot Nothing
                        Dim g As Geometry = f.GetGeometryRef()
                        If bAsIs OrElse (g IsNot Nothing AndAlso GeometryKind(g.GetGeometryType()) = k) Then
                            Using oOut As New Feature(h.ActiveLayer.GetLayerDefn())
                                DatasetHandle.CopyAttributes(f, oOut)
                                If g IsNot Nothing Then
                                    If multi.Contains(k) Then oOut.SetGeometryDirectly(Ogr.ForceTo(g, Ogr.GT_GetCollection(k))) Else oOut.SetGeometry(g)
                                End If
                                h.ActiveLayer.CreateFeature(oOut)
                            End Using
                        End If
                        f.Dispose()
                        f = pLayer.GetNextFeature()
                    End While
                Next
            Finally
                h.ActiveLayer.Dispose()
                h.Dataset.Dispose()
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' The output for a layer written into a workspace: "folder/name.shp" in a folder, "x.gdb\name" in a
    ''' geodatabase, GeoPackage or SQLite file. The name keeps letters, digits and "_" (others become "_").
    ''' </summary>
    Friend Function WorkspaceOutputName(ByVal sWorkspace As String, ByVal sLayerName As String) As String
        Dim sName As String = New String(sLayerName.Select(Function(c) If(Char.IsLetterOrDigit(c), c, "_"c)).ToArray())
        Select Case IO.Path.GetExtension(sWorkspace.TrimEnd("\"c, "/"c)).ToLowerInvariant()
            Case ".gdb", ".gpkg", ".sqlite"
                Return sWorkspace.TrimEnd("\"c, "/"c) & "\" & sName
            Case Else
                Return IO.Path.Combine(sWorkspace, sName & ".shp")
        End Select
    End Function

    ''' <summary>
    ''' Writes the layer's features of eKind (all for wkbUnknown) as OSM XML: a point as a node, a line
    ''' as a way, a one-ring polygon as a closed way tagged area=yes, other polygons as multipolygon
    ''' relations of outer and inner ways; the set attribute values are the tags. The ids count
    ''' from 1. An existing file is not overwritten. False when nothing of eKind was found.
    ''' </summary>
    Private Function WriteOsmXml(ByVal pLayer As Layer, ByVal sOutFName As String, ByVal eKind As wkbGeometryType) As Boolean
        If IO.File.Exists(sOutFName) Then Return False
        Dim oWgs84 As New OSGeo.OSR.SpatialReference("")
        oWgs84.ImportFromEPSG(4326)
        Dim oToWgs84 As OSGeo.OSR.CoordinateTransformation = DistanceSelectors.LinePartTools.Transformation(pLayer.GetSpatialRef(), oWgs84)
        Dim nodes As New List(Of XElement), ways As New List(Of XElement), relations As New List(Of XElement)
        Dim lId As Long = 0
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ' A way through the points of a line or ring (a ring ends on its first node).
        Dim AddWay = Function(oLine As Geometry, tags As List(Of XElement)) As Long
                         Dim way As New XElement("way")
                         Dim n As Integer = oLine.GetPointCount()
                         Dim bRing As Boolean = n > 3 AndAlso oLine.GetX(0) = oLine.GetX(n - 1) AndAlso oLine.GetY(0) = oLine.GetY(n - 1)
                         Dim lFirst As Long = 0
                         For i As Integer = 0 To If(bRing, n - 2, n - 1)
                             lId += 1
                             nodes.Add(New XElement("node", New XAttribute("id", lId), New XAttribute("lat", oLine.GetY(i).ToString("0.#########", inv)), New XAttribute("lon", oLine.GetX(i).ToString("0.#########", inv))))
                             If i = 0 Then lFirst = lId
                             way.Add(New XElement("nd", New XAttribute("ref", lId)))
                         Next
                         If bRing Then way.Add(New XElement("nd", New XAttribute("ref", lFirst)))
                         lId += 1
                         way.SetAttributeValue("id", lId)
                         way.Add(tags)
                         ways.Add(way)
                         Return lId
                     End Function
        Dim oDefn As FeatureDefn = pLayer.GetLayerDefn()
        pLayer.ResetReading()
        Dim f As Feature = pLayer.GetNextFeature()
        While f IsNot Nothing
            Dim g As Geometry = f.GetGeometryRef()
            Dim k As wkbGeometryType = WantedKind(g, eKind)
            If k <> wkbGeometryType.wkbUnknown Then
                Dim tags As New List(Of XElement)
                For i As Integer = 0 To oDefn.GetFieldCount() - 1
                    If f.IsFieldSetAndNotNull(i) Then tags.Add(New XElement("tag", New XAttribute("k", oDefn.GetFieldDefn(i).GetName()), New XAttribute("v", f.GetFieldAsString(i))))
                Next
                g = g.Clone()
                If oToWgs84 IsNot Nothing Then g.Transform(oToWgs84)
                Dim parts As New List(Of Geometry)
                If Ogr.GT_Flatten(g.GetGeometryType()) = k Then
                    parts.Add(g)
                Else
                    For i As Integer = 0 To g.GetGeometryCount() - 1
                        parts.Add(g.GetGeometryRef(i))
                    Next
                End If
                If k = wkbGeometryType.wkbPoint Then
                    For Each p As Geometry In parts
                        lId += 1
                        nodes.Add(New XElement("node", New XAttribute("id", lId), New XAttribute("lat", p.GetY(0).ToString("0.#########", inv)), New XAttribute("lon", p.GetX(0).ToString("0.#########", inv)), tags))
                    Next
                ElseIf k = wkbGeometryType.wkbLineString Then
                    For Each p As Geometry In parts
                        AddWay(p, tags)
                    Next
                ElseIf parts.Count = 1 AndAlso parts(0).GetGeometryCount() = 1 Then
                    tags.Add(New XElement("tag", New XAttribute("k", "area"), New XAttribute("v", "yes")))
                    AddWay(parts(0).GetGeometryRef(0), tags)
                Else
                    Dim relation As New XElement("relation")
                    For Each p As Geometry In parts
                        For r As Integer = 0 To p.GetGeometryCount() - 1
                            Dim lWay As Long = AddWay(p.GetGeometryRef(r), New List(Of XElement))
                            relation.Add(New XElement("member", New XAttribute("type", "way"), New XAttribute("ref", lWay), New XAttribute("role", If(r = 0, "outer", "inner"))))
                        Next
                    Next
                    lId += 1
                    relation.SetAttributeValue("id", lId)
                    relation.Add(tags, New XElement("tag", New XAttribute("k", "type"), New XAttribute("v", "multipolygon")))
                    relations.Add(relation)
                End If
            End If
            f.Dispose()
            f = pLayer.GetNextFeature()
        End While
        If lId = 0 Then Return False
        ' Nodes come first, then ways, then relations, as OSM readers expect.
        Call New XDocument(New XElement("osm", New XAttribute("version", "0.6"), New XAttribute("generator", "DataAccess"), nodes, ways, relations)).Save(sOutFName)
        Return True
    End Function

End Module
End Namespace
