Namespace DataAccess
''' <summary>
''' Coordinates are Double, while Weight and Size are Single.
''' </summary>
Friend Class Vertex

    Protected _x As Double
    Protected _y As Double
    ''' <summary>
    ''' A Single keeps about 7 significant digits. A Double weight narrowed with CSng loses
    ''' precision: 0.1 stored as a Single reads back as about 0.100000001 when widened to Double.
    ''' </summary>
    Protected _weight As Single
    Protected _size As Single

    Public Sub New(ByVal xValue As Double, ByVal yValue As Double)

        ' The two-argument form sets Weight and Size to 0.
        _x = xValue
        _y = yValue
        _weight = 0
        _size = 0

    End Sub

    ''' <summary>
    ''' Arguments run x, y, weight, size. A Double passed for weight or size needs CSng when Option
    ''' Strict is On.
    ''' </summary>
    Public Sub New(ByVal xValue As Double, ByVal yValue As Double, ByVal weightValue As Single, ByVal sizeValue As Single)

        _x = xValue
        _y = yValue
        _weight = weightValue
        _size = sizeValue

    End Sub

    ''' <summary>
    ''' Unlike the ReadOnly fields of PointD, these coordinates can be set after construction.
    ''' </summary>
    Public Property X() As Double
        Get
            Return (_x)
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return (_y)
        End Get
        Set(ByVal value As Double)
            _y = value
        End Set
    End Property

    Public Property Weight() As Single
        Get
            Return (_weight)
        End Get
        Set(ByVal value As Single)
            _weight = value
        End Set
    End Property

    Public Property Size() As Single
        Get
            Return (_size)
        End Get
        Set(ByVal value As Single)
            _size = value
        End Set
    End Property

End Class
End Namespace
