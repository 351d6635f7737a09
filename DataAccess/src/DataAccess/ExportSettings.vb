Namespace DataAccess
''' <summary>
''' The parameterless constructor leaves the strings, Bounds, Properties and Flags as Nothing, Dpi
''' and Quality at 0, and every Boolean False. Properties and Flags must be assigned before entries
''' are added to them. Bounds and both dictionaries are held by reference, so changes made through
''' another holder show up here.
''' </summary>
Friend Class ExportSettings

    ''' <summary>
    ''' OutputPath and FileName are stored apart. Nothing here joins them or checks that the path
    ''' exists.
    ''' </summary>
    Protected _outputPath As String
    ''' <summary>
    ''' Dpi and Quality are Integer with no range check, so the default 0 is stored and returned as
    ''' it is.
    ''' </summary>
    Protected _dpi As Integer
    Protected _fileName As String
    Protected _format As String
    Protected _title As String
    Protected _author As String
    ''' <summary>
    ''' Bounds is an Envelope, whose constructor takes MinX, MaxX, MinY, MaxY in that order.
    ''' </summary>
    Protected _bounds As Envelope
    Protected _prefix As String
    ''' <summary>
    ''' A Dictionary with String keys uses case-sensitive ordinal comparison by default, so "Title"
    ''' and "title" are different keys. Calling Add with a key that is already present throws
    ''' ArgumentException.
    ''' </summary>
    Protected _properties As Dictionary(Of String, String)
    Protected _suffix As String
    Protected _includeHeader As Boolean
    ''' <summary>
    ''' Reading a missing key through the indexer throws KeyNotFoundException instead of returning
    ''' False. Use TryGetValue or ContainsKey to read flags that may be absent.
    ''' </summary>
    Protected _flags As Dictionary(Of String, Boolean)
    Protected _quality As Integer
    Protected _overwrite As Boolean
    Protected _compress As Boolean

    Friend Sub New()
    End Sub

    Friend Property OutputPath() As String
        Get
            Return (_outputPath)
        End Get
        Set(ByVal value As String)
            _outputPath = value
        End Set
    End Property

    Friend Property Dpi() As Integer
        Get
            Return (_dpi)
        End Get
        Set(ByVal value As Integer)
            _dpi = value
        End Set
    End Property

    Friend Property FileName() As String
        Get
            Return (_fileName)
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Friend Property Format() As String
        Get
            Return (_format)
        End Get
        Set(ByVal value As String)
            _format = value
        End Set
    End Property

    Friend Property Title() As String
        Get
            Return (_title)
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Friend Property Author() As String
        Get
            Return (_author)
        End Get
        Set(ByVal value As String)
            _author = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the reference it is given. Assigning Nothing clears Bounds without any
    ''' error.
    ''' </summary>
    Friend Property Bounds() As Envelope
        Get
            Return (_bounds)
        End Get
        Set(ByVal value As Envelope)
            _bounds = value
        End Set
    End Property

    Friend Property Prefix() As String
        Get
            Return (_prefix)
        End Get
        Set(ByVal value As String)
            _prefix = value
        End Set
    End Property

    ''' <summary>
    ''' After a new dictionary is assigned, entries in the old one are no longer seen through this
    ''' object. Other holders of the old dictionary can still use it.
    ''' </summary>
    Friend Property Properties() As Dictionary(Of String, String)
        Get
            Return (_properties)
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _properties = value
        End Set
    End Property

    Friend Property Suffix() As String
        Get
            Return (_suffix)
        End Get

        Set(ByVal value As String)
            _suffix = value
        End Set
    End Property

    Friend Property IncludeHeader() As Boolean
        Get
            Return (_includeHeader)
        End Get
        Set(ByVal value As Boolean)
            _includeHeader = value
        End Set
    End Property

    Friend Property Flags() As Dictionary(Of String, Boolean)
        Get
            Return (_flags)
        End Get
        Set(ByVal value As Dictionary(Of String, Boolean))
            _flags = value
        End Set
    End Property

    Friend Property Quality() As Integer
        Get
            Return (_quality)
        End Get
        Set(ByVal value As Integer)
            _quality = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrite and Compress are independent flags, and this class does not read either one
    ''' itself.
    ''' </summary>
    Friend Property Overwrite() As Boolean
        Get
            Return (_overwrite)
        End Get
        Set(ByVal value As Boolean)
            _overwrite = value
        End Set
    End Property

    Friend Property Compress() As Boolean
        Get
            Return (_compress)
        End Get
        Set(ByVal value As Boolean)
            _compress = value
        End Set
    End Property

End Class
End Namespace
