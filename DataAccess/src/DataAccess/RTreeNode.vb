' Represents one node of a bounding-box tree: an Id, an optional RoadEdge, an axis-aligned box
' given by MinX, MaxX, MinY and MaxY, a Level and a list of child nodes. Children are held as
' direct references, while the parent is recorded only as an integer index, so finding the parent
' needs whatever list that index refers to. Area is worked out from the box on every read, so it
' follows any later change to the bounds.
Namespace DataAccess
Friend Class RTreeNode

#Region "Private Variables and Constants"
    Protected _id As Integer
    Protected _edge As RoadEdge
    Protected _level As Integer = 0
    Protected _minX As Double 'MinX
    Protected _maxX As Double 'MaxX
    Protected _minY As Double 'MinY
    Protected _maxY As Double 'MaxY 
    Protected _children As List(Of RTreeNode)
    ''' <summary>
    ''' -1 is the starting value before any parent index is assigned; bounds start at 0, so a fresh
    ''' node has zero Area.
    ''' </summary>
    Protected _parentIndex As Integer = -1

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Children starts as an empty list, so callers can add to it straight away; p_edge is passed
    ''' ByRef but only its reference is stored.
    ''' </summary>
    Public Sub New(ByVal p_id As Integer, ByRef p_edge As RoadEdge)

        'Initialise
        _id = p_id
        _edge = p_edge
        _children = New List(Of RTreeNode)

    End Sub

#End Region

#Region "Properties"
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    Public Property Edge() As RoadEdge
        Get
            Return _edge
        End Get
        Set(ByVal Value As RoadEdge)
            _edge = Value
        End Set
    End Property

    Public Property Level() As Integer
        Get
            Return _level
        End Get
        Set(ByVal Value As Integer)
            _level = Value
        End Set
    End Property

    Public Property MinX() As Double
        Get
            Return _minX
        End Get
        Set(ByVal Value As Double)
            _minX = Value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return _maxX
        End Get
        Set(ByVal Value As Double)
            _maxX = Value
        End Set
    End Property

    Public Property MinY() As Double
        Get
            Return _minY
        End Get
        Set(ByVal Value As Double)
            _minY = Value
        End Set
    End Property

    Public Property MaxY() As Double
        Get
            Return _maxY
        End Get
        Set(ByVal Value As Double)
            _maxY = Value
        End Set
    End Property

    Public Property Children() As List(Of RTreeNode)
        Get
            Return _children
        End Get
        Set(ByVal Value As List(Of RTreeNode))
            _children = Value
        End Set
    End Property

    Public Property ParentIndex() As Integer
        Get
            Return _parentIndex
        End Get
        Set(ByVal Value As Integer)
            _parentIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Width times height of the box: X from 2 to 5 and Y from 1 to 4 give 3 × 3 = 9. It assumes
    ''' each Min is not above its Max.
    ''' </summary>
    Public ReadOnly Property Area() As Double
        'Area
        Get
            'Calculate area 
            Return (_maxX - _minX) * (_maxY - _minY)
        End Get
    End Property
#End Region

End Class
End Namespace
