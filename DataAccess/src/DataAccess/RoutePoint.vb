' Stores a point with X and Y coordinates, a Radius, an Angle, an associated NetworkNode and its
' Index in a wider point list. NodeGroup.Points and SolverSettings.Points hold these, and Node
' lets a point refer to a NetworkNode.
Namespace DataAccess
Friend Class RoutePoint

#Region "Private Variables and Constants"

    Protected _x As Double 'X Coordinate
    Protected _y As Double 'Y Coordinate
    Protected _radius As Single
    Protected _angle As Single
    Protected _node As NetworkNode
    Protected _index As Integer 'Position in the global point list

#End Region

#Region "Public Properties"

    Friend Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Friend Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property

    Friend Property Radius() As Single
        Get
            Return _radius
        End Get
        Set(ByVal value As Single)
            _radius = value
        End Set
    End Property

    Friend Property Angle() As Single
        Get
            Return _angle
        End Get
        Set(ByVal Value As Single)
            _angle = Value
        End Set
    End Property

    Friend Property Node() As NetworkNode
        Get
            Return _node
        End Get
        Set(ByVal value As NetworkNode)
            _node = value
        End Set
    End Property

    Friend Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' p_z is stored as Radius and p_d as Angle. Node stays Nothing and Index starts at 0, which is
    ''' also the first valid list position, so Index alone cannot tell a fresh point from the first
    ''' one.
    ''' </summary>
    Friend Sub New(ByVal p_x As Double, ByVal p_y As Double, ByVal p_z As Single, ByVal p_d As Single)

        'Initialise
        _x = p_x 'X Coordinate
        _y = p_y 'Y Coordinate
        _radius = p_z
        _angle = p_d
        _index = 0

    End Sub

#End Region

End Class
End Namespace
