Imports WelmeRio
Imports OSGeo
Imports GeoCore

Namespace Global.App
    ''' <summary>
    ''' Layer access for the wizards over OGR: the host's layers, output-path checks, the units
    ''' label, default tolerance, geometry type name and extent of a layer. Each function stands
    ''' here once.
    ''' </summary>
    Friend Module LayerService

        ''' <summary>
        ''' The host's layers (ResultStore) whose geometry is one of the given types (Vector: any), as
        ''' a 1-based Collection of their paths, in the host's order.
        ''' </summary>
        Friend Function LoadLayers(ByVal types As List(Of GeoType)) As Collection
            Dim col As New Collection
            For Each item As String() In ResultStore.Layers
                Dim geometry As GeoType
                If HostGeoType(item(3), geometry) AndAlso (types.Contains(geometry) OrElse types.Contains(GeoType.Vector)) Then col.Add(item(4))
            Next
            Return col
        End Function

        ''' <summary>
        ''' The hosts name a layer's geometry Polygon, Polyline, Point or Multipoint.
        ''' </summary>
        Private Function HostGeoType(ByVal geometry As String, ByRef geoType As GeoType) As Boolean
            Select Case geometry.Trim().ToLowerInvariant()
                Case "polygon" : geoType = GeoCore.GeoType.Polygon
                Case "polyline" : geoType = GeoCore.GeoType.Polyline
                Case "point" : geoType = GeoCore.GeoType.Point
                Case "multipoint" : geoType = GeoCore.GeoType.Multipoint
                Case Else : Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' The output path as the engine takes it (trimmed; empty when no output was chosen).
        ''' </summary>
        Friend Function BuildResultPath(ByVal outputLayer As String) As String
            If outputLayer Is Nothing Then Return String.Empty
            Return outputLayer.Trim()
        End Function

        ''' <summary>
        ''' For an existing output layer: True when it can be opened for writing.
        ''' </summary>
        Friend Function IsLayerFileValid(ByVal outputLayer As String) As Boolean
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(outputLayer, True)
            If handle Is Nothing Then Return False
            handle.Close()
            Return True
        End Function

        ''' <summary>
        ''' The units label of a layer: the linear unit name of its spatial reference, the angular one
        ''' for geographic coordinates, empty when the layer has none or does not open.
        ''' </summary>
        Friend Function GetLayerSrefLinearUnits(ByVal layer As String) As String
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return String.Empty
            Try
                Dim srs As OSR.SpatialReference = handle.Layer.GetSpatialRef()
                If srs Is Nothing Then Return String.Empty
                If srs.IsGeographic() <> 0 Then Return srs.GetAngularUnitsName()
                Return srs.GetLinearUnitsName()
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' SnapPolylineWizard: the kind of a layer's coordinate system, "GEOGRAPHIC", "PROJECTED" or
        ''' "LOCAL"; "" when it has none or the layer does not open.
        ''' </summary>
        Friend Function GetCoordSysTypeName(ByVal layer As String) As String
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return String.Empty
            Try
                Dim srs As OSR.SpatialReference = handle.Layer.GetSpatialRef()
                If srs Is Nothing Then Return String.Empty
                If srs.IsGeographic() <> 0 Then Return "GEOGRAPHIC"
                If srs.IsProjected() <> 0 Then Return "PROJECTED"
                Return "LOCAL"
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' FlipPolylineZWizard: True when the layer opens as a MapInfo table (OGR's "MapInfo File"
        ''' driver reads it).
        ''' </summary>
        Friend Function IsMapInfoLayer(ByVal layer As String) As Boolean
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return False
            Try
                Return handle.DataSource.GetDriver().GetName() = "MapInfo File"
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' The default fuzzy tolerance of a layer: 1/10000 of the longer side of its extent (0 when
        ''' the layer does not open).
        ''' </summary>
        Friend Function GetDefaultFuzzyTolerance(ByVal layer As String) As Double
            Dim ext As Extent = GetLayerExtent(layer)
            If ext Is Nothing Then Return 0
            Return Math.Max(ext.MaxX - ext.MinX, ext.MaxY - ext.MinY) / 10000.0
        End Function

        ''' <summary>
        ''' The layer's geometry as a GeoType name (Point, Multipoint, Polyline, Polygon), or "" when
        ''' the layer does not open or holds another kind.
        ''' </summary>
        Friend Function GetLayerGeoType(ByVal layer As String) As String
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return String.Empty
            Try
                Select Case OGR.Ogr.GT_Flatten(handle.Layer.GetGeomType())
                    Case OGR.wkbGeometryType.wkbPoint : Return GeoCore.GeoType.Point.ToString()
                    Case OGR.wkbGeometryType.wkbMultiPoint : Return GeoCore.GeoType.Multipoint.ToString()
                    Case OGR.wkbGeometryType.wkbLineString, OGR.wkbGeometryType.wkbMultiLineString : Return GeoCore.GeoType.Polyline.ToString()
                    Case OGR.wkbGeometryType.wkbPolygon, OGR.wkbGeometryType.wkbMultiPolygon : Return GeoCore.GeoType.Polygon.ToString()
                End Select
                Return String.Empty
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' True when the layer's geometry carries Z values.
        ''' </summary>
        Friend Function CheckForZ(ByVal layer As String) As Boolean
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return False
            Try
                Return OGR.Ogr.GT_HasZ(handle.Layer.GetGeomType()) <> 0
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' ProjectLayerWizard: the input can be projected to the reference layer's coordinate system
        ''' when both layers open and each has a spatial reference; otherwise errorText tells which.
        ''' </summary>
        Friend Function CheckMatchOutLayName(ByVal layer As String, ByVal reference As String, ByRef errorText As String) As Boolean
            For Each path As String In {layer, reference}
                Dim handle As PathValidator = PathValidator.OpenOGRVectPath(path)
                If handle Is Nothing Then
                    errorText = "The layer does not open: " & path
                    Return False
                End If
                Dim hasSrs As Boolean = handle.Layer.GetSpatialRef() IsNot Nothing
                handle.Close()
                If Not hasSrs Then
                    errorText = "The layer has no coordinate system: " & path
                    Return False
                End If
            Next
            errorText = String.Empty
            Return True
        End Function

        ''' <summary>
        ''' StationLinesWizard: the station lines' default length (the engine's "BBOX" and "Unlimit")
        ''' is the diagonal of the layer's extent, so it must be above zero; False when the layer does
        ''' not open.
        ''' </summary>
        Friend Function CheckAreaForDefaultDistance(ByVal layer As String) As Boolean
            Dim ext As Extent = GetLayerExtent(layer)
            Return ext IsNot Nothing AndAlso Math.Sqrt((ext.MaxX - ext.MinX) ^ 2 + (ext.MaxY - ext.MinY) ^ 2) > 0
        End Function

        ''' <summary>
        ''' The layer's extent, named after the layer; Nothing when the layer does not open.
        ''' </summary>
        Friend Function GetLayerExtent(ByVal layer As String) As Extent
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return Nothing
            Try
                Dim env As New OGR.Envelope()
                handle.Layer.GetExtent(env, 1)
                Return New Extent(env.MinX, env.MinY, env.MaxX, env.MaxY, handle.Layer.GetName())
            Finally
                handle.Close()
            End Try
        End Function

        ''' <summary>
        ''' The layer part of a path: the name after the container separator, or the file name
        ''' without its extension.
        ''' </summary>
        Friend Function GetLayerName(ByVal layer As String) As String
            Dim path As String = layer.Trim().Replace("\"c, "/"c)
            If IO.File.Exists(path) Then Return IO.Path.GetFileNameWithoutExtension(path)
            Return IO.Path.GetFileNameWithoutExtension(path.Substring(path.LastIndexOf("/"c) + 1))
        End Function

        ''' <summary>
        ''' The data source part of a path: the container of a container\layer path, or the file.
        ''' </summary>
        Friend Function GetDatasetFromLayer(ByVal layer As String) As String
            Dim path As String = layer.Trim()
            If IO.File.Exists(path.Replace("\"c, "/"c)) Then Return path
            Dim cut As Integer = path.LastIndexOfAny(New Char() {"\"c, "/"c})
            If cut <= 0 Then Return path
            Return path.Substring(0, cut)
        End Function

        ''' <summary>
        ''' The layers of a data source file (ImportFromGeoPackage's list), each with its geometry
        ''' field's name ("" for a table without geometry); Nothing when OGR does not open the file.
        ''' </summary>
        Friend Function GetLayers_Fields(ByVal dataSource As String) As Dictionary(Of String, String)
            OGR.Ogr.RegisterAll()
            Using ds As OGR.DataSource = OGR.Ogr.Open(dataSource.Trim().Replace("\"c, "/"c), 0)
                If ds Is Nothing Then Return Nothing
                Dim layers As New Dictionary(Of String, String)
                For i As Integer = 0 To ds.GetLayerCount() - 1
                    layers(ds.GetLayerByIndex(i).GetName()) = ds.GetLayerByIndex(i).GetGeometryColumn()
                Next
                Return layers
            End Using
        End Function

        ''' <summary>
        ''' RedefineFieldsWizard: the field names of a layer joined by ";", "" when it does not open.
        ''' </summary>
        Friend Function GetFields(ByVal layer As String) As String
            Dim names As List(Of String) = FieldService.GetFieldNamesList(layer, "", False)
            If names Is Nothing Then Return String.Empty
            Return String.Join(";", names)
        End Function

        ''' <summary>
        ''' EliminatepolygonsWizard: the smallest, largest and mean measure of the layer's polygons,
        ''' their circularity (4 pi area / perimeter squared) for GeoConst.EliminateByCircularity, else
        ''' their linear thickness (2 area / perimeter). False when the layer does not open or holds
        ''' no polygon with a perimeter.
        ''' </summary>
        Friend Function GetMinMaxMeanLinearThickness(ByVal layer As String, ByVal method As String, ByRef min As Double, ByRef max As Double, ByRef mean As Double) As Boolean
            Dim values As List(Of Double) = PolygonMeasures(layer, method)
            If values Is Nothing OrElse values.Count = 0 Then Return False
            min = values.Min()
            max = values.Max()
            mean = values.Average()
            Return True
        End Function

        ''' <summary>
        ''' EliminatepolygonsWizard: how many polygons have a measure (as GetMinMaxMeanLinearThickness)
        ''' up to the threshold.
        ''' </summary>
        Friend Function GetSelectedCountLinearThickness(ByVal layer As String, ByVal method As String, ByVal threshold As Double) As Integer
            Dim values As List(Of Double) = PolygonMeasures(layer, method)
            If values Is Nothing Then Return 0
            Return values.Where(Function(v) v <= threshold).Count()
        End Function

        Private Function PolygonMeasures(ByVal layer As String, ByVal method As String) As List(Of Double)
            Dim handle As PathValidator = PathValidator.OpenOGRVectPath(layer)
            If handle Is Nothing Then Return Nothing
            Dim values As New List(Of Double)
            Try
                handle.Layer.ResetReading()
                Dim f As OGR.Feature = handle.Layer.GetNextFeature()
                While f IsNot Nothing
                    Dim g As OGR.Geometry = f.GetGeometryRef()
                    Dim perimeter As Double = If(g Is Nothing, 0, g.Boundary().Length())
                    If perimeter > 0 Then
                        If method = GeoConst.EliminateByCircularity Then
                            values.Add(4 * Math.PI * g.Area() / (perimeter * perimeter))
                        Else
                            values.Add(2 * g.Area() / perimeter)
                        End If
                    End If
                    f.Dispose()
                    f = handle.Layer.GetNextFeature()
                End While
            Finally
                handle.Close()
            End Try
            Return values
        End Function
    End Module
End Namespace
