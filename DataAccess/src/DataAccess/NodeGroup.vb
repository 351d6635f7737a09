' Gathers network nodes under a root NetworkNode, together with a RoutePoint list, a NetworkNode
' list, a Visited flag and an optional parent group. Parent links let groups form a chain toward
' an outer group. Visited is a plain flag that nothing here resets.
Namespace DataAccess
Friend Class NodeGroup

#Region "Private Variables and Constants"

    Protected _root As NetworkNode
    Protected _pointList As List(Of RoutePoint)
    Protected _nodeList As List(Of NetworkNode)
    Protected _visited As Boolean
    Protected _parentGroup As NodeGroup

#End Region

#Region "Public Properties"

    Friend Property RootNode() As NetworkNode
        Get
            Return _root
        End Get
        Set(ByVal value As NetworkNode)
            _root = value
        End Set
    End Property

    Friend Property Points() As List(Of RoutePoint)
        Get
            Return _pointList
        End Get
        Set(ByVal value As List(Of RoutePoint))
            _pointList = value
        End Set
    End Property

    Friend Property Nodes() As List(Of NetworkNode)
        Get
            Return _nodeList
        End Get
        Set(ByVal value As List(Of NetworkNode))
            _nodeList = value
        End Set
    End Property

    Friend Property Visited() As Boolean
        Get
            Return _visited
        End Get
        Set(ByVal value As Boolean)
            _visited = value
        End Set
    End Property

    Friend Property Parent() As NodeGroup
        Get
            Return _parentGroup
        End Get
        Set(ByVal value As NodeGroup)
            _parentGroup = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Points and Nodes start as Nothing rather than as empty lists, so a caller must assign them
    ''' before adding items.
    ''' </summary>
    Friend Sub New(ByVal p_line As NetworkNode)

        'Initialise
        _root = p_line
        _pointList = Nothing
        _nodeList = Nothing
        _visited = False
        _parentGroup = Nothing

    End Sub

#End Region

End Class
End Namespace
