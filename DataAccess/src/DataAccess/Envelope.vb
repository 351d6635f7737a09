' Holds an axis-aligned rectangle as four bounds that callers may read and reset one at a time,
' and derives its width and height from them.
Namespace DataAccess
Friend Class Envelope

    Protected _minX As Double
    Protected _minY As Double
    Protected _maxX As Double
    Protected _maxY As Double

    ''' <summary>
    ''' Takes the bounds in OGR's order: MinX, MaxX, MinY, MaxY.
    ''' </summary>
    Public Sub New(ByVal minXValue As Double, ByVal maxXValue As Double, ByVal minYValue As Double, ByVal maxYValue As Double)

        ' Arguments arrive in MinX, MaxX, MinY, MaxY order but are stored by name, so passing them
        ' in X, Y order mixes up the X and Y ranges without any error.
        _minX = minXValue
        _minY = minYValue
        _maxX = maxXValue
        _maxY = maxYValue

    End Sub

    Public Property MinX() As Double
        Get
            Return (_minX)
        End Get
        Set(ByVal value As Double)
            _minX = value
        End Set
    End Property

    Public Property MinY() As Double
        Get
            Return (_minY)
        End Get
        Set(ByVal value As Double)
            _minY = value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return (_maxX)
        End Get
        Set(ByVal value As Double)
            _maxX = value
        End Set
    End Property

    Public Property MaxY() As Double
        Get
            Return (_maxY)
        End Get
        Set(ByVal value As Double)
            _maxY = value
        End Set
    End Property

    ''' <summary>
    ''' Neither the constructor nor the setters order the bounds, so Width and Height come out
    ''' negative when a minimum exceeds its maximum; MinX 10 and MaxX 4 give -6.
    ''' </summary>
    Public Function Width() As Double
        Return _maxX - _minX
    End Function

    Public Function Height() As Double
        Return _maxY - _minY
    End Function

End Class
End Namespace
