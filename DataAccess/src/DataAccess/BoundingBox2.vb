' Holds a mutable axis-aligned 2D rectangle as minimum and maximum X and Y. The properties read
' and write the fields directly, with no check that a minimum stays below its maximum.
Namespace DataAccess
Friend Class BoundingBox2
    Protected _minX As Double
    Protected _minY As Double
    Protected _maxX As Double
    Protected _maxY As Double

#Region "Public"

    ''' <summary>
    ''' Arguments come in min X, min Y, max X, max Y order and are stored exactly as given, even if
    ''' swapped.
    ''' </summary>
    Public Sub New(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double)
        _minX = minX
        _minY = minY
        _maxX = maxX
        _maxY = maxY
    End Sub


    Public Property MinX() As Double
        Get
            Return _minX
        End Get
        Set(ByVal value As Double)
            _minX = value
        End Set
    End Property

    Public Property MinY() As Double
        Get
            Return _minY
        End Get
        Set(ByVal value As Double)
            _minY = value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return _maxX
        End Get
        Set(ByVal value As Double)
            _maxX = value
        End Set
    End Property

    Public Property MaxY() As Double
        Get
            Return _maxY
        End Get
        Set(ByVal value As Double)
            _maxY = value
        End Set
    End Property
#End Region

End Class
End Namespace
