Namespace DataAccess
''' <summary>
''' Weight, offset and scale are Double values stored without range checks. Pattern is an unchecked
''' Integer. Each colour channel is a Byte, which limits it to 0 through 255 by type.
''' </summary>
Friend Class LineStyle

    ''' <summary>
    ''' Weight, Offset and Scale keep the values as given, and zero or negative numbers are not
    ''' rejected.
    ''' </summary>
    Protected _weight As Double
    Protected _offset As Double
    Protected _scale As Double
    Protected _pattern As Integer
    ''' <summary>
    ''' Only three channels are stored, with no alpha. Converting an Integer outside 0 to 255 with
    ''' CByte throws OverflowException at the caller, before the value reaches this class.
    ''' </summary>
    Protected _red As Byte
    Protected _green As Byte
    Protected _blue As Byte

    ''' <summary>
    ''' There is no parameterless constructor, so all seven values must be given. The order is
    ''' weight, offset, scale, pattern, then red, green, blue.
    ''' </summary>
    Public Sub New(ByVal weightValue As Double, ByVal offsetValue As Double, ByVal scaleValue As Double, ByVal patternValue As Integer, ByVal redValue As Byte, ByVal greenValue As Byte, ByVal blueValue As Byte)

        _weight = weightValue
        _offset = offsetValue
        _scale = scaleValue
        _pattern = patternValue
        _red = redValue
        _green = greenValue
        _blue = blueValue

    End Sub

    Public Property Weight() As Double
        Get
            Return (_weight)
        End Get
        Set(ByVal value As Double)
            _weight = value
        End Set
    End Property

    Public Property Offset() As Double
        Get
            Return (_offset)
        End Get
        Set(ByVal value As Double)
            _offset = value
        End Set
    End Property

    Public Property Scale() As Double
        Get
            Return (_scale)
        End Get
        Set(ByVal value As Double)
            _scale = value
        End Set
    End Property

    ''' <summary>
    ''' Pattern is an Integer code, and this class does not define what its values mean.
    ''' </summary>
    Public Property Pattern() As Integer
        Get
            Return (_pattern)
        End Get
        Set(ByVal value As Integer)
            _pattern = value
        End Set
    End Property

    Public Property Red() As Byte
        Get
            Return (_red)
        End Get
        Set(ByVal value As Byte)
            _red = value
        End Set
    End Property

    Public Property Green() As Byte
        Get
            Return (_green)
        End Get
        Set(ByVal value As Byte)
            _green = value
        End Set
    End Property

    Public Property Blue() As Byte
        Get
            Return (_blue)
        End Get
        Set(ByVal value As Byte)
            _blue = value
        End Set
    End Property

End Class
End Namespace
