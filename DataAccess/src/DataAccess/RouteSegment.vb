' Describes a segment as an integer Offset, a list of integer Indices, and StartIndex and EndIndex
' values. Its three constructors fill in progressively more of these, and -1 is what StartIndex
' and EndIndex hold when no value was supplied.
Namespace DataAccess
Friend Class RouteSegment

#Region "Private Variables and Constants"

    Protected _offset As Integer
    Protected _indices As List(Of Integer)
    Protected _startIndex As Integer
    Protected _endIndex As Integer

#End Region

#Region "Public Properties"

    Public Property Offset() As Integer
        Get
            Return _offset
        End Get
        Set(ByVal Value As Integer)
            _offset = Value
        End Set
    End Property

    Public Property Indices() As List(Of Integer)
        Get
            Return _indices
        End Get
        Set(ByVal Value As List(Of Integer))
            _indices = Value
        End Set
    End Property

    Public Property StartIndex() As Integer
        Get
            Return _startIndex
        End Get
        Set(ByVal Value As Integer)
            _startIndex = Value
        End Set
    End Property

    Public Property EndIndex() As Integer
        Get
            Return _endIndex
        End Get
        Set(ByVal Value As Integer)
            _endIndex = Value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Starts with its own empty list, so Indices is not Nothing on this path.
    ''' </summary>
    Public Sub New()
        'Initialise
        _offset = 0
        _indices = New List(Of Integer)
        _startIndex = -1
        _endIndex = -1

    End Sub

    ''' <summary>
    ''' Offset comes from p_lineID, and Indices is the caller's own list object, so later changes to
    ''' that list show through here. Passing Nothing leaves Indices as Nothing.
    ''' </summary>
    Public Sub New(ByVal p_lineID As Integer, ByRef p_surfaceLineGroup As List(Of Integer))
        'Initialise
        _offset = p_lineID
        _indices = p_surfaceLineGroup
        _startIndex = -1
        _endIndex = -1

    End Sub

    ''' <summary>
    ''' p_upCatchmentID becomes StartIndex and p_downCatchmentID becomes EndIndex.
    ''' </summary>
    Public Sub New(ByVal p_lineID As Integer, ByRef p_surfaceLineGroup As List(Of Integer), ByVal p_upCatchmentID As Integer, ByVal p_downCatchmentID As Integer)
        'Initialise
        _offset = p_lineID
        _indices = p_surfaceLineGroup
        _startIndex = p_upCatchmentID
        _endIndex = p_downCatchmentID

    End Sub

#End Region

End Class
End Namespace
