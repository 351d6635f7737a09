Namespace DataAccess
''' <summary>
''' Position is stored by reference, so a tuple shared with another object moves this label too.
''' </summary>
Friend Class LabelPoint

    ''' <summary>
    ''' The parameterless constructor leaves both Text and Position as Nothing, so callers must
    ''' check Position before reading its values.
    ''' </summary>
    Protected _text As String
    Protected _position As MeasureTuple
    ''' <summary>
    ''' Angle is a Double whose unit and range are not enforced here.
    ''' </summary>
    Protected _angle As Double

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run text, position, angle. The MeasureTuple passed in is stored as it is, not
    ''' copied.
    ''' </summary>
    Friend Sub New(ByVal textValue As String, ByVal positionValue As MeasureTuple, ByVal angleValue As Double)

        _text = textValue
        _position = positionValue
        _angle = angleValue

    End Sub

    Friend Property Text() As String
        Get
            Return (_text)
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Friend Property Position() As MeasureTuple
        Get
            Return (_position)
        End Get
        Set(ByVal value As MeasureTuple)
            _position = value
        End Set
    End Property

    Friend Property Angle() As Double
        Get
            Return (_angle)
        End Get
        Set(ByVal value As Double)
            _angle = value
        End Set
    End Property

End Class
End Namespace
