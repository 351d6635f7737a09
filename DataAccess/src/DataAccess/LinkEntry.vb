' Pairs a NetworkNode with an integer Rank, and NetworkNode.Edge can point at such an entry, so a
' node and its link can refer to each other.
Namespace DataAccess
Friend Class LinkEntry

#Region "Private Variables and Constants"

    Protected _node As NetworkNode
    Protected _rank As Integer

#End Region

#Region "Public Properties"

    Friend Property Node() As NetworkNode
        Get
            Return _node
        End Get
        Set(ByVal value As NetworkNode)
            _node = value
        End Set
    End Property

    Friend Property Rank() As Integer
        Get
            Return _rank
        End Get
        Set(ByVal value As Integer)
            _rank = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' A new entry has no node and rank 0 until the caller sets both.
    ''' </summary>
    Friend Sub New()

        'Initialise
        _node = Nothing
        _rank = 0

    End Sub

#End Region

End Class
End Namespace
