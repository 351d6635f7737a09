Imports WelmeRio
Imports OSGeo.OGR

Namespace Global.App
    ''' <summary>
    ''' Metadane na Field_info
    ''' </summary>
    Class FieldDefinition
        ''Private fields
        Protected _name As String
        ''' <summary>
        ''' FieldType is OGR's enumeration, imported from OSGeo.OGR.
        ''' </summary>
        Protected _dataType As FieldType
        Protected _width As Integer
        Protected _precision As Integer
        ''' <summary>
        ''' Leaves the name Nothing, width and precision 0, and the data type at enum value 0, which
        ''' is OGR's OFTInteger.
        ''' </summary>
        Friend Sub New()

        End Sub
        'Constructor with params
        Friend Sub New(ByVal name As String, ByVal dataType As FieldType, ByVal width As Integer, ByVal precision As Integer)
            _name = name
            _dataType = dataType
            _width = width
            _precision = precision
        End Sub

        Friend Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Friend Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
            End Set
        End Property
        Friend Property Precision() As Integer
            Get
                Return _precision
            End Get
            Set(ByVal value As Integer)
                _precision = value
            End Set
        End Property
        ''' <summary>
        ''' Setting this does not adjust Width or Precision; the caller keeps the three consistent.
        ''' </summary>
        Friend Property DataType() As FieldType
            Get
                Return _dataType
            End Get
            Set(ByVal value As FieldType)
                _dataType = value
            End Set

        End Property

    End Class
End Namespace
