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

End Class


End Namespace
