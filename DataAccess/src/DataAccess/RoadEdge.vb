' Stores one edge record: start and end names, an integer Capacity, a Double Cost, Previous and
' Next edges, an IsOpen flag and a Visits counter. Previous and Next allow edges to be chained in
' both directions, and Cost is the key that RouteIndex.EdgeCostComparer sorts by. The properties
' only store values, so the caller keeps every link and counter consistent.
Namespace DataAccess
Friend Class RoadEdge

#Region "Private Variables and Constants"
    Protected _startName As String
    Protected _endName As String
    Protected _capacity As Integer
    Protected _cost As Double
    Protected _previous As RoadEdge
    Protected _next As RoadEdge
    Protected _openFlag As Boolean
    Protected _visitCount As Integer
#End Region

#Region "Public Properties"

    Public Property StartName() As String
        Get
            Return _startName
        End Get
        Set(ByVal value As String)
            _startName = value
        End Set
    End Property

    Property EndName() As String
        Get
            Return _endName
        End Get
        Set(ByVal value As String)
            _endName = value
        End Set
    End Property

    Property Capacity() As Integer
        Get
            Return _capacity
        End Get
        Set(ByVal value As Integer)
            _capacity = value
        End Set
    End Property

    Property Cost() As Double
        Get
            Return _cost
        End Get
        Set(ByVal value As Double)
            _cost = value
        End Set
    End Property

    Public Property Previous() As RoadEdge
        Get
            Return _previous
        End Get
        Set(ByVal value As RoadEdge)
            _previous = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Next is a Visual Basic keyword; setting it does not update the other
    ''' edge's Previous.
    ''' </summary>
    Public Property [Next]() As RoadEdge
        Get
            Return _next
        End Get
        Set(ByVal value As RoadEdge)
            _next = value
        End Set
    End Property

    Public Property IsOpen() As Boolean
        Get
            Return _openFlag
        End Get
        Set(ByVal value As Boolean)
            _openFlag = value
        End Set
    End Property

    Public Property Visits() As Integer
        Get
            Return _visitCount
        End Get
        Set(ByVal value As Integer)
            _visitCount = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' p_input_point_ID becomes StartName, p_label becomes EndName and p_sys_id becomes Capacity. A
    ''' new edge is open, costs 0, has no visits and has no neighbours.
    ''' </summary>
    Public Sub New(ByVal p_input_point_ID As String, ByVal p_label As String, ByVal p_sys_id As Integer)

        'Initialise
        _startName = p_input_point_ID
        _endName = p_label
        _capacity = p_sys_id
        _cost = 0
        _previous = Nothing
        _next = Nothing
        _openFlag = True
        _visitCount = 0

    End Sub

#End Region

End Class
End Namespace
