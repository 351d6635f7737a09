' Collects settings and working values for a solver run: vertex and edge counts, start and end
' vertex ids, weight and penalty factors, coordinate bounds of the data, a point limit, lists of
' RoutePoint and LinkEntry items, and a tolerance for point comparisons. Many further counters and
' indices are kept only as protected fields, with no properties. The Tolerance setter reads the
' bounds, so MinX, MaxX, MinY and MaxY must be set before Tolerance, or the lower limit it
' enforces is computed from zero bounds. MaxFloat is fixed in the constructor and read-only
' afterwards.
Namespace DataAccess
Friend Class SolverSettings

#Region "Private Variables and Constants"

    Protected _vertexTotal As Integer
    Protected _edgeTotal As Integer
    Protected _sourceCode As Integer
    Protected _startVertexId As Integer
    Protected _endVertexId As Integer
    Protected _polygonTotal As Integer
    Protected _junctionTotal As Integer
    Protected _weightValue As Single
    Protected _penaltyValue As Single
    Protected _minXValue As Double 'Database min X
    Protected _maxXValue As Double 'Database max X
    Protected _minYValue As Double 'Database min Y
    Protected _maxYValue As Double 'Database max Y
    Protected _pointLimitValue As Integer
    Protected _pointItems As List(Of RoutePoint)
    Protected _linkItems As List(Of LinkEntry)
    Protected _indexItems As List(Of Integer)
    Protected _currentPoint As RoutePoint
    Protected _limitCode As Integer = 9994
    Protected _stepCount As Integer
    Protected _retryCount As Integer
    Protected _bestIndex As Integer
    Protected _worstIndex As Integer
    Protected _lowIndex As Integer
    Protected _highIndex As Integer
    Protected _probeCount As Integer
    Protected _depthLimit As Integer
    Protected _nodeLimit As Integer
    Protected _edgeLimit As Integer
    Protected _searchStep As Integer
    Protected _mergeCount As Integer
    Protected _markerIndex As Integer
    Protected _phaseIndex As Integer
    Protected _maxFloatValue As Single
    Protected _precision As Integer = 11
    Protected _toleranceValue As Double = 0.00001 'For point comparisons 
    ''' <summary>
    ''' Initialised from _toleranceValue declared just above, so it starts at 0.00001² = 1e-10; the
    ''' Tolerance setter keeps the two in step afterwards.
    ''' </summary>
    Protected _toleranceSquared As Double = _toleranceValue * _toleranceValue
    Protected _circleConstant As Double = 4 * Math.Atan(1)
    Protected _titleText As String
    Protected _notesText As String = String.Empty
    Protected _residual As Double
    Protected _sentinel As Integer = -2000000000

#End Region

#Region "Public Properties"

    Friend Property VertexCount() As Integer
        Get
            Return _vertexTotal
        End Get
        Set(ByVal value As Integer)
            _vertexTotal = value
        End Set
    End Property

    Friend Property EdgeCount() As Integer
        Get
            Return _edgeTotal
        End Get
        Set(ByVal value As Integer)
            _edgeTotal = value
        End Set
    End Property

    Friend Property StartVertex() As Integer
        Get
            Return _startVertexId
        End Get
        Set(ByVal value As Integer)
            _startVertexId = value
        End Set
    End Property

    Friend Property EndVertex() As Integer
        Get
            Return _endVertexId
        End Get
        Set(ByVal value As Integer)
            _endVertexId = value
        End Set
    End Property

    Friend Property Weight() As Single
        Get
            Return _weightValue
        End Get
        Set(ByVal value As Single)
            _weightValue = value
        End Set
    End Property

    Friend Property Penalty() As Single
        Get
            Return _penaltyValue
        End Get
        Set(ByVal value As Single)
            _penaltyValue = value
        End Set
    End Property

    Friend Property MinX() As Double
        Get
            Return _minXValue
        End Get
        Set(ByVal value As Double)
            _minXValue = value
        End Set
    End Property

    Friend Property MaxX() As Double
        Get
            Return _maxXValue
        End Get
        Set(ByVal value As Double)
            _maxXValue = value
        End Set
    End Property

    Friend Property MinY() As Double
        Get
            Return _minYValue
        End Get
        Set(ByVal value As Double)
            _minYValue = value
        End Set
    End Property

    Friend Property MaxY() As Double
        Get
            Return _maxYValue
        End Get
        Set(ByVal value As Double)
            _maxYValue = value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter; its value is assigned only in the constructor.
    ''' </summary>
    Friend ReadOnly Property MaxFloat() As Single
        Get
            Return _maxFloatValue
        End Get
    End Property

    Friend Property PointLimit() As Integer
        Get
            Return _pointLimitValue
        End Get
        Set(ByVal value As Integer)
            _pointLimitValue = value
        End Set
    End Property

    ''' <summary>
    ''' Points and Links are created empty by the constructor, so they are Nothing only if a caller
    ''' assigns Nothing.
    ''' </summary>
    Friend Property Points() As List(Of RoutePoint)
        Get
            Return _pointItems
        End Get
        Set(ByVal value As List(Of RoutePoint))
            _pointItems = value
        End Set
    End Property

    Friend Property Links() As List(Of LinkEntry)
        Get
            Return _linkItems
        End Get
        Set(ByVal value As List(Of LinkEntry))
            _linkItems = value
        End Set
    End Property

    Friend Property Tolerance() As Double
        Get
            Return _toleranceValue
        End Get
        Set(ByVal value As Double)
            ' Determine limit for coordinate comparisons
            ' The minimum is based on distance  
            ' Widest dimension
            Dim l_tempDist1 As Double = Math.Max(Math.Abs(_maxXValue), Math.Abs(_minXValue))
            Dim l_tempDist2 As Double = Math.Max(Math.Abs(_maxYValue), Math.Abs(_minYValue))
            ' The limit scales with the largest absolute coordinate on either axis. X from -1000
            ' to 500000 and Y from 0 to 200 give 500000, so the limit is 500000 × 1e-13 = 5e-8.
            Dim l_maxDist As Double = Math.Max(l_tempDist1, l_tempDist2)

            Dim l_limit As Double = l_maxDist * 0.0000000000001 '1.0E-13 

            'don't allow the user to decrease beyond this limit
            If value > l_limit Then
                ' With that limit, 0.001 is kept as given, while 1e-9 falls to the else branch and
                ' becomes 5e-8. A value equal to the limit, zero, negative or NaN also ends up as
                ' the limit, because the test is a strict greater-than.
                _toleranceValue = value
                _toleranceSquared = _toleranceValue * _toleranceValue
            Else
                ' With all bounds still 0 the limit is 0, so any positive value is accepted as
                ' given.
                _toleranceValue = l_limit
                _toleranceSquared = _toleranceValue * _toleranceValue
            End If

        End Set
    End Property

    ''' <summary>
    ''' Title has no initialiser and starts as Nothing, whereas Notes starts as an empty string.
    ''' </summary>
    Friend Property Title() As String
        Get
            Return _titleText
        End Get
        Set(ByVal value As String)
            _titleText = value
        End Set
    End Property

    Friend Property Notes() As String
        Get
            Return _notesText
        End Get
        Set(ByVal Value As String)
            _notesText = Value
        End Set
    End Property

#End Region

#Region "Constructors"

    Friend Sub New()

        'Initialise
        _pointItems = New List(Of RoutePoint)
        _linkItems = New List(Of LinkEntry)
        _indexItems = New List(Of Integer)
        _pointLimitValue = 70001

        ' Builds MaxFloat from four raw bytes. The array is reversed before BitConverter.ToSingle
        ' reads it, so on a little-endian machine the bytes as written here are taken most
        ' significant first.
        Dim l_arr(0 To 3) As Byte
        l_arr(0) = 127
        l_arr(1) = 127
        l_arr(2) = 255
        l_arr(3) = 255
        Array.Reverse(l_arr)
        _maxFloatValue = BitConverter.ToSingle(l_arr, 0)

    End Sub

#End Region

End Class
End Namespace
