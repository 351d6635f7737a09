' Describes one node of a linked structure: an integer Id, optional Parent and Sibling nodes, a
' LinkEntry edge, and Depth and Flags integers. Parent and Sibling let callers chain nodes upward
' and sideways without keeping a child list. Edge ties the node to a LinkEntry whose Node property
' can point back. The class only stores these references, and nothing here keeps the two
' directions in step.
Namespace DataAccess
Friend Class NetworkNode

#Region "Private Variables and Constants"

    Protected _nodeId As Integer
    Protected _parentNode As NetworkNode
    Protected _siblingNode As NetworkNode
    Protected _edgeLink As LinkEntry
    Protected _depth As Integer
    Protected _flags As Integer

#End Region

#Region "Public Properties"

    Friend Property Id() As Integer
        Get
            Return _nodeId
        End Get
        Set(ByVal value As Integer)
            _nodeId = value
        End Set
    End Property

    Friend Property Parent() As NetworkNode
        Get
            Return _parentNode
        End Get
        Set(ByVal value As NetworkNode)
            _parentNode = value
        End Set
    End Property

    Friend Property Sibling() As NetworkNode
        Get
            Return _siblingNode
        End Get
        Set(ByVal value As NetworkNode)
            _siblingNode = value
        End Set
    End Property

    Friend Property Edge() As LinkEntry
        Get
            Return _edgeLink
        End Get
        Set(ByVal value As LinkEntry)
            _edgeLink = value
        End Set
    End Property

    Friend Property Depth() As Integer
        Get
            Return _depth
        End Get
        Set(ByVal value As Integer)
            _depth = value
        End Set
    End Property

    Friend Property Flags() As Integer
        Get
            Return _flags
        End Get
        Set(ByVal value As Integer)
            _flags = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Id comes from p_lineId. Depth keeps its default of 0 and every link starts as Nothing, so
    ''' callers must wire Parent, Sibling and Edge afterwards.
    ''' </summary>
    Friend Sub New(ByVal p_firstPointIndex As Integer, ByVal p_lineId As Integer)

        'Initialise
        _nodeId = p_lineId

        _parentNode = Nothing

        _siblingNode = Nothing

        _edgeLink = Nothing

        _flags = 0

    End Sub

#End Region

End Class
End Namespace
