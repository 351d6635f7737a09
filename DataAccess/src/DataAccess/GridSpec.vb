' Lays a grid of square cells over an OGR envelope. The origin is the envelope's minimum corner,
' optionally pushed out by one cell. Column and row counts are rounded up so the cells cover the
' whole extent, and the maximum corner is then recomputed from those counts, so it can lie past
' the envelope's own maximum.
Namespace DataAccess
Friend Class GridSpec
    Protected _minX As Double 'min x
    Protected _minY As Double 'min y
    Protected _maxX As Double 'max x
    Protected _maxY As Double 'max y
    Protected _columns As Integer
    Protected _rows As Integer
    Protected _cellSize As Double

    ''' <summary>
    ''' With isHalfResolution the margin adds one cell on every side. For X from 0 to 10 with cells
    ''' of 3, the plain grid has ceil(10/3)=4 columns and MaxX 12, while the widened grid starts at
    ''' -3, spans 16, and has 6 columns with MaxX 15.
    ''' </summary>
    Public Sub New(ByVal envelope As OSGeo.OGR.Envelope, ByVal resolution_t As Double, Optional ByVal isHalfResolution As Boolean = False)
        Try
            Me._cellSize = resolution_t
            Dim wx As Double
            Dim wy As Double
            If isHalfResolution Then
                'expand the boundary by one cell on each side
                _minX = envelope.MinX - resolution_t
                _minY = envelope.MinY - resolution_t
                wx = (envelope.MaxX - envelope.MinX) + resolution_t * 2
                wy = (envelope.MaxY - envelope.MinY) + resolution_t * 2
            Else
                'origin of lineGrid
                _minX = envelope.MinX
                _minY = envelope.MinY
                'width of boundary
                wx = envelope.MaxX - envelope.MinX
                wy = envelope.MaxY - envelope.MinY
            End If
            'get number of columns and rows
            _columns = CInt(Math.Ceiling(wx / _cellSize))
            ' A zero cell size makes the quotient infinite or NaN, CInt then throws, and the Catch
            ' leaves columns, rows and both maxima at 0.
            _rows = CInt(Math.Ceiling(wy / _cellSize))
            ' The maxima come from the rounded counts, not from the envelope, so the last column
            ' and row are whole cells.
            _maxX = _minX + _columns * _cellSize
            _maxY = _minY + _rows * _cellSize

        Catch ex As Exception

        End Try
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


    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal value As Integer)
            _columns = value
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal value As Integer)
            _rows = value
        End Set
    End Property

    Public Property CellSize() As Double
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Double)
            _cellSize = value
        End Set
    End Property
End Class
End Namespace
