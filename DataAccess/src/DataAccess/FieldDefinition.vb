' Describes one attribute field in OGR terms: a name, an OGR field type, and width and precision
' integers, all of which can be set after construction.
Namespace DataAccess
Friend Class FieldDefinition

    Protected _name As String
    Protected _fieldType As OSGeo.OGR.FieldType
    Protected _width As Integer
    Protected _precision As Integer

    ''' <summary>
    ''' Leaves the name Nothing and the type, width and precision at their zero defaults.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal nameValue As String, ByVal typeValue As OSGeo.OGR.FieldType, ByVal widthValue As Integer, ByVal precisionValue As Integer)

        _name = nameValue
        _fieldType = typeValue
        _width = widthValue
        _precision = precisionValue

    End Sub

    Friend Property Name() As String
        Get
            Return (_name)
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Brackets let the property use the reserved word Type as its name.
    ''' </summary>
    Friend Property [Type]() As OSGeo.OGR.FieldType
        Get
            Return (_fieldType)
        End Get
        Set(ByVal value As OSGeo.OGR.FieldType)
            _fieldType = value
        End Set
    End Property

    Friend Property Width() As Integer
        Get
            Return (_width)
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Friend Property Precision() As Integer
        Get
            Return (_precision)
        End Get
        Set(ByVal value As Integer)
            _precision = value
        End Set
    End Property

End Class
End Namespace
