Namespace DataAccess
''' <summary>
''' Holds arc parameters without checking or deriving any of them. Radius, angles, segment count,
''' direction and tolerance are all taken as given, so callers must keep them consistent with each
''' other. Each value can also be replaced afterwards through its property, and no other value is
''' updated to match.
''' </summary>
Friend Class CurveParameters

    ''' <summary>
    ''' Origin and center are held as separate pairs, and nothing checks that the origin lies Radius
    ''' away from the center.
    ''' </summary>
    Protected _originX As Double
    Protected _originY As Double
    Protected _radius As Double
    Protected _centerX As Double
    Protected _centerY As Double
    ''' <summary>
    ''' Segments and Direction are Integer with no limit set here, so zero or negative values are
    ''' stored as they are.
    ''' </summary>
    Protected _segments As Integer
    Protected _direction As Integer
    ''' <summary>
    ''' The angles have no unit and no range fixed by this class. Nothing normalizes them, so a
    ''' StartAngle larger than EndAngle, or a value beyond a full turn, is kept as passed.
    ''' </summary>
    Protected _startAngle As Double
    Protected _endAngle As Double
    Protected _tolerance As Double

    ''' <summary>
    ''' The ten arguments are positional and eight of them are Double, so swapping two Double
    ''' arguments still compiles and stores wrong values. The order is origin X, origin Y, radius,
    ''' center X, center Y, segments, direction, start angle, end angle, tolerance. There is no
    ''' parameterless constructor, so every value must be given at creation.
    ''' </summary>
    Public Sub New(ByVal originXValue As Double, ByVal originYValue As Double, ByVal radiusValue As Double,
                   ByVal centerXValue As Double, ByVal centerYValue As Double, ByVal segmentsValue As Integer,
                   ByVal directionValue As Integer, ByVal startAngleValue As Double, ByVal endAngleValue As Double, ByVal toleranceValue As Double)

        _originX = originXValue
        _originY = originYValue
        _radius = radiusValue
        _centerX = centerXValue
        _centerY = centerYValue
        _segments = segmentsValue
        _direction = directionValue
        _startAngle = startAngleValue
        _endAngle = endAngleValue
        _tolerance = toleranceValue

    End Sub

    Public Property OriginX() As Double
        Get
            Return (_originX)
        End Get
        Set(ByVal value As Double)
            _originX = value
        End Set
    End Property

    Public Property OriginY() As Double
        Get
            Return (_originY)
        End Get
        Set(ByVal value As Double)
            _originY = value
        End Set
    End Property

    Public Property Radius() As Double
        Get
            Return (_radius)
        End Get
        Set(ByVal value As Double)
            _radius = value
        End Set
    End Property

    Public Property CenterX() As Double
        Get
            Return (_centerX)
        End Get
        Set(ByVal value As Double)
            _centerX = value
        End Set
    End Property

    Public Property CenterY() As Double
        Get
            Return (_centerY)
        End Get
        Set(ByVal value As Double)
            _centerY = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Segments does not recompute Tolerance, and setting Tolerance does not recompute
    ''' Segments.
    ''' </summary>
    Public Property Segments() As Integer
        Get
            Return (_segments)
        End Get
        Set(ByVal value As Integer)
            _segments = value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return (_direction)
        End Get
        Set(ByVal value As Integer)
            _direction = value
        End Set
    End Property

    Public Property StartAngle() As Double
        Get
            Return (_startAngle)
        End Get
        Set(ByVal value As Double)
            _startAngle = value
        End Set
    End Property

    Public Property EndAngle() As Double
        Get
            Return (_endAngle)
        End Get
        Set(ByVal value As Double)
            _endAngle = value
        End Set
    End Property

    Public Property Tolerance() As Double
        Get
            Return (_tolerance)
        End Get
        Set(ByVal value As Double)
            _tolerance = value
        End Set
    End Property

End Class
End Namespace
