Namespace DataAccess
''' <summary>
''' Length is a Short and Precision a Double. Both are stored as passed, with no range check.
''' </summary>
Friend Class FieldSpec

    ''' <summary>
    ''' Name is Nothing after the parameterless constructor, and Length and Precision are 0.
    ''' </summary>
    Protected _name As String
    ''' <summary>
    ''' Short caps Length at 32767. A caller holding a larger Integer must narrow it, and CShort
    ''' throws OverflowException when the value is out of range.
    ''' </summary>
    Protected _length As Short
    Protected _precision As Double

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run name, length, precision.
    ''' </summary>
    Friend Sub New(ByVal nameValue As String, ByVal lengthValue As Short, ByVal precisionValue As Double)

        _name = nameValue
        _length = lengthValue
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

    Friend Property Length() As Short
        Get
            Return (_length)
        End Get
        Set(ByVal value As Short)
            _length = value
        End Set
    End Property

    Friend Property Precision() As Double
        Get
            Return (_precision)
        End Get
        Set(ByVal value As Double)
            _precision = value
        End Set
    End Property

End Class
End Namespace
