Imports WelmeRio
Namespace Global.App
    ''' <summary>
    ''' BBox
    ''' </summary>
    Class Extent
        ''' <summary>
        ''' The four bounds are independent fields; nothing checks that a minimum is at most its
        ''' maximum.
        ''' </summary>
        Protected _minX As Double
        Protected _minY As Double
        Protected _maxX As Double
        Protected _maxY As Double
        Protected _name As String

        ''' <summary>
        '''  Empty constructor
        ''' </summary>
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Constructor with params
        ''' </summary>
        Friend Sub New(ByVal minx As Double, ByVal miny As Double, ByVal maxx As Double, ByVal maxy As Double, ByVal name As String)
            _minX = minx
            _minY = miny
            _maxX = maxx
            _maxY = maxy
            _name = name
        End Sub
        ''' <summary>
        ''' All the properties get and set their fields unchanged, with no checking.
        ''' </summary>
        Friend Property MinX() As Double
            Get
                Return _minX
            End Get
            Set(ByVal value As Double)
                _minX = value
            End Set
        End Property
        Friend Property MinY() As Double
            Get
                Return _minY
            End Get
            Set(ByVal value As Double)
                _minY = value
            End Set
        End Property
        Friend Property MaxX() As Double
            Get
                Return _maxX
            End Get
            Set(ByVal value As Double)
                _maxX = value
            End Set
        End Property
        Friend Property MaxY() As Double
            Get
                Return _maxY
            End Get
            Set(ByVal value As Double)
                _maxY = value
            End Set
        End Property
        Friend Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

    End Class
End Namespace
