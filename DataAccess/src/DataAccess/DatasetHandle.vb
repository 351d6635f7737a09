Namespace DataAccess
''' <summary>
''' Holds the OGR objects for one open dataset. It never disposes them itself, so callers close
''' ActiveLayer and then Dataset.
''' </summary>
Friend Class DatasetHandle
	Protected _filePath As String = String.Empty
	''' <summary>
	''' Setters do no checks. Assigning a new data source does not release the old one or its layer.
	''' </summary>
	Protected _dataSource As OSGeo.OGR.DataSource = Nothing
	Protected _activeLayer As OSGeo.OGR.Layer = Nothing
	Protected _featureDefinition As OSGeo.OGR.FeatureDefn = Nothing
	''' <summary>
	''' Until it is set, this holds the default value of the enum.
	''' </summary>
	Protected _geometryType As OSGeo.OGR.wkbGeometryType
	Protected _outputName As String = String.Empty
	Protected _fileDriver As OSGeo.OGR.Driver = Nothing
	Protected _description As String = String.Empty
	Protected _options As Dictionary(Of String, String) = Nothing

	Public Property Dataset As OSGeo.OGR.DataSource
		Get
			Return _dataSource
		End Get
		Set(value As OSGeo.OGR.DataSource)
			_dataSource = value
		End Set
	End Property
	Public Property ActiveLayer As OSGeo.OGR.Layer
		Get
			Return _activeLayer
		End Get
		Set(value As OSGeo.OGR.Layer)
			_activeLayer = value
		End Set
	End Property
	Public Property GeometryType As OSGeo.OGR.wkbGeometryType
		Get
			Return _geometryType
		End Get
		Set(value As OSGeo.OGR.wkbGeometryType)
			_geometryType = value
		End Set
	End Property
	Public Property OutputName As String
		Get
			Return _outputName
		End Get
		Set(value As String)
			_outputName = value
		End Set
	End Property
	Public Property Driver As OSGeo.OGR.Driver
		Get
			Return _fileDriver
		End Get
		Set(value As OSGeo.OGR.Driver)
			_fileDriver = value
		End Set
	End Property
	Public Property Options As Dictionary(Of String, String)
		Get
			Return _options
		End Get
		Set(value As Dictionary(Of String, String))
			_options = value
		End Set
	End Property
	Public Property Description As String
		Get
			Return _description
		End Get
		Set(value As String)
			_description = value
		End Set
	End Property
	Public Property FilePath As String
		Get
			Return _filePath
		End Get
		Set(value As String)
			_filePath = value
		End Set
	End Property

	''' <summary>
	''' OGR driver that writes each output extension. A name "container\layer" is written into the
	''' container (x.gpkg\roads, x.gdb\roads).
	''' </summary>
	Private Shared ReadOnly OutputDrivers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
		{".shp", "ESRI Shapefile"}, {".gpkg", "GPKG"}, {".gdb", "OpenFileGDB"}, {".sqlite", "SQLite"},
		{".geojson", "GeoJSON"}, {".json", "GeoJSON"}, {".kml", "KML"}, {".gml", "GML"},
		{".tab", "MapInfo File"}, {".mif", "MapInfo File"}, {".dxf", "DXF"}}

	Private Const ShapefileDriver As String = "ESRI Shapefile"

	''' <summary>
	''' Opens a vector dataset by name: a file or folder path (its first layer), or a layer inside a
	''' container, "x.gpkg\layer" or "x.gdb\layer". Backslashes are turned into path separators.
	''' sOptions is kept in Options ("KEY=VALUE;..."); the engine passes "". Returns Nothing when
	''' the dataset or layer cannot be opened.
	''' </summary>
	Friend Shared Function OpenDataset(ByVal sName As String, Optional ByVal sOptions As String = "") As DatasetHandle
		If String.IsNullOrWhiteSpace(sName) Then Return Nothing
		EnvironmentSetup.InitializeEnvironment()
		' A failure leaves its own reason for NativeMethods.GetLastErrorMessage, not an older one.
		OSGeo.GDAL.Gdal.ErrorReset()
		Dim sPath As String = NormalisePath(sName)
		Dim ds As OSGeo.OGR.DataSource = Nothing
		Dim lyr As OSGeo.OGR.Layer = Nothing
		Try
			Dim sContainer As String = Nothing, sLayer As String = Nothing
			If SplitLayerReference(sPath, sContainer, sLayer) Then
				ds = OpenSource(sContainer, 0)
				If ds IsNot Nothing Then lyr = ds.GetLayerByName(sLayer)
			Else
				ds = OpenSource(sPath, 0)
				If ds IsNot Nothing AndAlso ds.GetLayerCount() > 0 Then lyr = ds.GetLayerByIndex(0)
			End If
		Catch ex As Exception
			lyr = Nothing
		End Try
		If lyr Is Nothing Then
			If ds IsNot Nothing Then ds.Dispose()
			Return Nothing
		End If
		Dim h As DatasetHandle = FromSource(ds, lyr, sPath)
		h.Options = ParseOptions(sOptions)
		Return h
	End Function

	''' <summary>
	''' True when the output name cannot be used because writing it would overwrite something: an
	''' existing file or folder, or an existing layer of a container. An empty name is refused too.
	''' </summary>
	Friend Shared Function OutputExists(ByVal sName As String) As Boolean
		If String.IsNullOrWhiteSpace(sName) Then Return True
		Dim sPath As String = NormalisePath(sName)
		If IO.File.Exists(sPath) OrElse IO.Directory.Exists(sPath) Then Return True
		Dim sContainer As String = Nothing, sLayer As String = Nothing
		If SplitLayerReference(sPath, sContainer, sLayer) AndAlso (IO.File.Exists(sContainer) OrElse IO.Directory.Exists(sContainer)) Then
			Dim h As DatasetHandle = OpenDataset(sPath)
			If h IsNot Nothing Then
				h.Dataset.Dispose()
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' True when the output name would be written by the OGR driver sKind.
	''' </summary>
	Friend Shared Function IsOfType(ByVal sName As String, ByVal sKind As String) As Boolean
		Return String.Equals(OutputDriverName(NormalisePath(sName)), sKind, StringComparison.OrdinalIgnoreCase)
	End Function

	''' <summary>
	''' Creates the output dataset and its layer for a worker: the driver comes from the output
	''' name's extension (see OutputDrivers); for "container\layer" the layer is added to the
	''' container, which is created when missing. Returns Nothing when the name has no known format
	''' or OGR refuses. The caller disposes ActiveLayer and then Dataset, which flushes the features.
	''' </summary>
	Friend Shared Function CreateOutput(ByVal sName As String, ByVal eGeometryType As OSGeo.OGR.wkbGeometryType, ByVal oSrs As OSGeo.OSR.SpatialReference) As DatasetHandle
		If String.IsNullOrWhiteSpace(sName) Then Return Nothing
		EnvironmentSetup.InitializeEnvironment()
		Dim sPath As String = NormalisePath(sName)
		Dim sDriver As String = OutputDriverName(sPath)
		If sDriver Is Nothing Then Return Nothing
		Dim ds As OSGeo.OGR.DataSource = Nothing
		Try
			Dim sContainer As String = Nothing, sLayer As String = Nothing
			If Not SplitLayerReference(sPath, sContainer, sLayer) Then
				sContainer = sPath
				sLayer = IO.Path.GetFileNameWithoutExtension(sPath)
			End If
			If IO.File.Exists(sContainer) OrElse IO.Directory.Exists(sContainer) Then
				ds = OpenSource(sContainer, 1)
			Else
				ds = OSGeo.OGR.Ogr.GetDriverByName(sDriver).CreateDataSource(sContainer, New String() {})
			End If
			If ds Is Nothing Then Return Nothing
			' Shapefiles store their text as UTF-8 (with a .cpg), so any script survives.
			Dim sOptions() As String = If(sDriver = ShapefileDriver, New String() {"ENCODING=UTF-8"}, New String() {})
			Dim lyr As OSGeo.OGR.Layer = ds.CreateLayer(sLayer, oSrs, eGeometryType, sOptions)
			If lyr Is Nothing Then
				ds.Dispose()
				Return Nothing
			End If
			Dim h As DatasetHandle = FromSource(ds, lyr, sPath)
			h.OutputName = sName
			Return h
		Catch ex As Exception
			If ds IsNot Nothing Then ds.Dispose()
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Adds every field of oSource's layer to this handle's layer, in the same order. A shapefile
	''' output shortens names longer than 10 characters.
	''' </summary>
	Friend Sub CopyFields(ByVal oSource As DatasetHandle)
		Dim oDefn As OSGeo.OGR.FeatureDefn = oSource.ActiveLayer.GetLayerDefn()
		For i As Integer = 0 To oDefn.GetFieldCount() - 1
			_activeLayer.CreateField(oDefn.GetFieldDefn(i), 1)
		Next
	End Sub

	''' <summary>
	''' Copies the set attribute values of oSource into the fields of oTarget that have the same
	''' name (or the name shortened to 10 characters, as a shapefile stores it).
	''' </summary>
	Friend Shared Sub CopyAttributes(ByVal oSource As OSGeo.OGR.Feature, ByVal oTarget As OSGeo.OGR.Feature)
		For i As Integer = 0 To oSource.GetFieldCount() - 1
			If Not oSource.IsFieldSetAndNotNull(i) Then Continue For
			Dim oField As OSGeo.OGR.FieldDefn = oSource.GetFieldDefnRef(i)
			Dim sField As String = oField.GetName()
			Dim iTarget As Integer = oTarget.GetFieldIndex(sField)
			If iTarget < 0 AndAlso sField.Length > 10 Then iTarget = oTarget.GetFieldIndex(sField.Substring(0, 10))
			If iTarget < 0 Then Continue For
			Select Case oField.GetFieldType()
				Case OSGeo.OGR.FieldType.OFTInteger
					oTarget.SetField(iTarget, oSource.GetFieldAsInteger(i))
				Case OSGeo.OGR.FieldType.OFTReal
					oTarget.SetField(iTarget, oSource.GetFieldAsDouble(i))
				Case Else
					oTarget.SetField(iTarget, oSource.GetFieldAsString(i))
			End Select
		Next
	End Sub

	''' <summary>
	''' Extent of the active layer (OGR computes it when the driver has none stored).
	''' </summary>
	Friend Function GetExtent() As Envelope
		Dim e As New OSGeo.OGR.Envelope()
		_activeLayer.GetExtent(e, 1)
		Return New Envelope(e.MinX, e.MaxX, e.MinY, e.MaxY)
	End Function

	Private Shared Function FromSource(ByVal ds As OSGeo.OGR.DataSource, ByVal lyr As OSGeo.OGR.Layer, ByVal sPath As String) As DatasetHandle
		Dim h As New DatasetHandle()
		h.Dataset = ds
		h.ActiveLayer = lyr
		h.GeometryType = lyr.GetGeomType()
		h.Driver = ds.GetDriver()
		' The engine's code for the shapefile format is its string-table entry 1329; other
		' formats are described by their OGR driver name.
		Dim sDriver As String = h.Driver.GetName()
		h.Description = If(sDriver = ShapefileDriver, StringDecoder.Decode(1329), sDriver)
		h.FilePath = sPath
		h.OutputName = lyr.GetName()
		Return h
	End Function

	''' <summary>
	''' Opens with OGR; Nothing (not an exception) when it cannot be opened.
	''' </summary>
	Private Shared Function OpenSource(ByVal sPath As String, ByVal iUpdate As Integer) As OSGeo.OGR.DataSource
		Try
			Return OSGeo.OGR.Ogr.Open(sPath, iUpdate)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Private Shared Function NormalisePath(ByVal sName As String) As String
		Return sName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
	End Function

	''' <summary>
	''' Splits "container/layer" when the part before the last separator is a container file or
	''' folder (.gpkg, .gdb, .sqlite).
	''' </summary>
	Private Shared Function SplitLayerReference(ByVal sPath As String, ByRef sContainer As String, ByRef sLayer As String) As Boolean
		Dim i As Integer = sPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
		If i <= 0 OrElse i = sPath.Length - 1 Then Return False
		Select Case IO.Path.GetExtension(sPath.Substring(0, i)).ToLowerInvariant()
			Case ".gpkg", ".gdb", ".sqlite"
				sContainer = sPath.Substring(0, i)
				sLayer = sPath.Substring(i + 1)
				Return True
		End Select
		Return False
	End Function

	Private Shared Function OutputDriverName(ByVal sPath As String) As String
		Dim sContainer As String = Nothing, sLayer As String = Nothing
		If Not SplitLayerReference(sPath, sContainer, sLayer) Then sContainer = sPath
		Dim sDriver As String = Nothing
		OutputDrivers.TryGetValue(IO.Path.GetExtension(sContainer), sDriver)
		Return sDriver
	End Function

	Private Shared Function ParseOptions(ByVal sOptions As String) As Dictionary(Of String, String)
		Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
		For Each sPair As String In If(sOptions, "").Split(";"c)
			Dim k As Integer = sPair.IndexOf("="c)
			If k > 0 Then d(sPair.Substring(0, k).Trim()) = sPair.Substring(k + 1).Trim()
		Next
		Return d
	End Function

End Class


End Namespace
