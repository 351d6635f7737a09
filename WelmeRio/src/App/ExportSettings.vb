Imports WelmeRio
Namespace Global.App
    Class ExportSettings
        Protected _outputName As String
        Protected _priority As Integer
        Protected _folderPath As String
        Protected _filePrefix As String
        Protected _fileSuffix As String
        Protected _extension As String

        ''' <summary>
        ''' An Extent object, so reading it may give Nothing until a caller assigns it. LayerCatalog
        ''' assigns an all-zero box when a service reports no extent.
        ''' </summary>
        Protected _format As Extent
        Protected _separator As String
        ''' <summary>
        ''' Keys are field names and values their aliases. Assigning through the indexer replaces a
        ''' repeated name instead of throwing.
        ''' </summary>
        Protected _columnAliases As Dictionary(Of String, String)
        Protected _template As String
        Protected _includeHeader As Boolean
        Protected _columnFlags As Dictionary(Of String, Boolean)
        Protected _maxRows As Integer
        Protected _overwrite As Boolean
        Protected _compress As Boolean

        ''' <summary>
        ''' Leaves every field at its default: strings, Format and both dictionaries Nothing,
        ''' integers 0, booleans False. Callers must assign a dictionary before adding entries.
        ''' </summary>
        Friend Sub New()

        End Sub

        Friend Property OutputName() As String
            Get
                Return _outputName
            End Get
            Set(ByVal value As String)
                _outputName = value
            End Set
        End Property
        Friend Property Priority() As Integer
            Get
                Return _priority
            End Get
            Set(ByVal value As Integer)
                _priority = value
            End Set
        End Property
        Friend Property FolderPath() As String
            Get
                Return _folderPath
            End Get
            Set(ByVal value As String)
                _folderPath = value
            End Set
        End Property
        Friend Property FilePrefix() As String
            Get
                Return _filePrefix
            End Get
            Set(ByVal value As String)
                _filePrefix = value
            End Set
        End Property

        Friend Property FileSuffix() As String
            Get
                Return _fileSuffix
            End Get
            Set(ByVal value As String)
                _fileSuffix = value
            End Set
        End Property

        Friend Property Extension() As String
            Get
                Return _extension
            End Get
            Set(ByVal value As String)
                _extension = value
            End Set
        End Property

        Friend Property Format() As Extent
            Get
                Return _format
            End Get
            Set(ByVal value As Extent)
                _format = value
            End Set
        End Property

        Friend Property Separator() As String
            Get
                Return _separator
            End Get
            Set(ByVal value As String)
                _separator = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored dictionary itself, so entries added through it change this
        ''' object.
        ''' </summary>
        Friend Property ColumnAliases() As Dictionary(Of String, String)
            Get
                Return _columnAliases
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                _columnAliases = value
            End Set
        End Property
        Friend Property Template() As String
            Get
                Return _template
            End Get
            Set(ByVal value As String)
                _template = value
            End Set
        End Property

        Friend Property IncludeHeader() As Boolean
            Get
                Return _includeHeader
            End Get
            Set(ByVal value As Boolean)
                _includeHeader = value
            End Set
        End Property

        ''' <summary>
        ''' Holds Nothing until a dictionary is assigned; nothing in this class creates one.
        ''' </summary>
        Friend Property ColumnFlags() As Dictionary(Of String, Boolean)
            Get
                Return _columnFlags
            End Get
            Set(ByVal value As Dictionary(Of String, Boolean))
                _columnFlags = value
            End Set
        End Property
        ''' <summary>
        ''' No range is enforced, so 0 and negative values are stored as given.
        ''' </summary>
        Friend Property MaxRows() As Integer
            Get
                Return _maxRows
            End Get
            Set(ByVal value As Integer)
                _maxRows = value
            End Set
        End Property
        ''' <summary>
        ''' For an ArcGIS layer this is True only when the service's hasZ text is exactly "True".
        ''' </summary>
        Friend Property Overwrite() As Boolean
            Get
                Return _overwrite
            End Get
            Set(ByVal value As Boolean)
                _overwrite = value
            End Set
        End Property

        ''' <summary>
        ''' For an ArcGIS layer this is True only when the service's hasM text is exactly "True".
        ''' </summary>
        Friend Property Compress() As Boolean
            Get
                Return _compress
            End Get
            Set(ByVal value As Boolean)
                _compress = value
            End Set
        End Property

    End Class
End Namespace
