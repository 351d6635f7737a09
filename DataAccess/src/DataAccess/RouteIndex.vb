' Holds lookup structures for routing: edges grouped by a string key, vertices grouped by an
' integer key, and a list of RTreeNode entries, all created empty by the constructor. It also
' provides a comparer that orders RoadEdge objects by Cost.
Namespace DataAccess
Friend Class RouteIndex

#Region "Private Variables and Constants"

    Protected _edgeIndex As Dictionary(Of String, List(Of RoadEdge))
    Protected _bucketIndex As Dictionary(Of Integer, List(Of Vertex))
    Protected _rootNodes As List(Of RTreeNode)
    Protected _scale As Single
    Protected _circleConstant As Double = 4 * Math.Atan(1)
    Protected _offset As Double = 0
    Protected _sentinelId As Short = -1

#End Region

#Region "Constructors"

    Public Sub New()

        'Initialise
        _edgeIndex = New Dictionary(Of String, List(Of RoadEdge))
        _bucketIndex = New Dictionary(Of Integer, List(Of Vertex))
        _rootNodes = New List(Of RTreeNode)

    End Sub


#End Region

#Region "Local Class Sorter"

    Friend Class EdgeCostComparer
        Implements IComparer(Of RoadEdge)

        ''' <summary>
        ''' Orders by ascending Cost, so costs 3.5, 1.0 and 2.0 sort to 1.0, 2.0, 3.5. Both edges
        ''' must be non-null because Cost is read directly.
        ''' </summary>
        Public Function Compare(ByVal e1 As RoadEdge, ByVal e2 As RoadEdge) As Integer Implements System.Collections.Generic.IComparer(Of RoadEdge).Compare
            'Is ascending
            If e1.Cost = e2.Cost Then
                Return 0
            ElseIf e1.Cost < e2.Cost Then
                Return -1
            Else
                Return 1
            End If
        End Function

    End Class

#End Region

End Class
End Namespace
