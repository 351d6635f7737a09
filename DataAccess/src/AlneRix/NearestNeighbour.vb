Imports DataAccess

Namespace AlneRix
''' <summary>
'''* Provides an optimized Nearest Neighbour algorithm using a
'''* KD-Tree (http://en.wikipedia.org/wiki/Kd-tree). Usually gives
'''* O(log n) search time in the size of the tree
'''* on continuous spaces
''' </summary>
Public Class NearestNeighbour(Of T)
    Implements System.Collections.IEnumerator

    ''' <summary>
    ''' Enumerates tree items in increasing distance from a query point, up to a set count and an
    ''' optional radius.
    ''' </summary>
    Private Private_point As Double()
    Private Private_metric As DistanceMetric
    Private Private_queue As MinHeap(Of KdNode(Of T))
    Private Private_best As MinMaxHeap(Of T)
    Private Private_bestNode As KdNode(Of T) = Nothing
    Private Private_maxNodeCountToCheck As Integer = 0
    Private Private_nodeCountToCheck As Integer
    Private Private_maxSearchRadius As Double
    Private Private_dist As Double = -1
    Private Private_value As T = Nothing

    ''' <summary>
    ''' Intialize a new instance of the NearestNeighbour class.
    ''' </summary>
    ''' <param name="parent">The tree to search.</param>
    ''' <param name="p">The point to search for.</param>
    ''' <param name="m">
    ''' Metric used to compute distances to the point.
    ''' </param>
    ''' <param name="nodeCountToCheck">
    ''' How many neighbours to return at most.
    ''' </param>
    ''' <param name="maxSearchRadius">
    ''' maximum radius to use for searching; if no results are
    ''' found within the specified radius, MoveNext returns False.
    ''' A negative value means no limit.
    ''' </param>
    Friend Sub New(ByVal parent As KdNode(Of T), ByVal p As Double(), ByVal m As DistanceMetric, ByVal nodeCountToCheck As Integer, ByVal maxSearchRadius As Double)
        ' constructor
        If ((p.Length <> parent._dimensions)) Then Throw New System.Exception("NearestNeighbour.New:  must specify a point of the same dimensionality as the tree")
        ' The query point is copied, so later changes to the caller's array do not affect the
        ' search.
        Me.Private_point = New Double(p.Length - 1) {}
        Array.Copy(p, Me.Private_point, p.Length)
        ' The number still to return, capped at the tree size. Each successful MoveNext lowers it
        ' by one.
        Me.Private_nodeCountToCheck = Math.Min(nodeCountToCheck, parent.Count)
        Me.Private_maxSearchRadius = maxSearchRadius
        Me.Private_metric = m
        Me.Private_bestNode = parent
        Me.Private_maxNodeCountToCheck = nodeCountToCheck
        Me.Private_dist = -1
        Me.Private_best = New MinMaxHeap(Of T)()
        Me.Private_queue = New MinHeap(Of KdNode(Of T))()
        ' The root goes in with priority 0, so the first pass starts there.
        Me.Private_queue.Push(0, parent)
    End Sub

    ''' <summary>
    ''' Move the enumerator to the next item.
    ''' </summary>
    ''' The next distance and item can be gotten
    ''' using the Distance and CurrentItem properties
    ''' or the Current property of the IEnumerator interface.
    Friend Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' Once the cap is used up, there is no current item.
        If ((Me.Private_nodeCountToCheck = 0)) Then
            Me.Private_value = Nothing
            Return False
        End If

        ' this loop explores the closest branch of the kd-tree.  As branching occurs, the
        ' non-chosen branches are placed in priority queue with respect to their distance
        ' from the target point.
        ' - it is possible for the queue to have branches that do not contain any points that
        '   meet distance requirements.  This clutter is ok, and will be dealt with in the
        '   next larger loop.
        ' branches will only be removed from the queue if they obviously can't contain the
        ' nearest neighbor.
        Do While (Me.Private_queue.Count > 0) AndAlso ((Me.Private_best.Count = 0) OrElse (Me.Private_queue.TopPriority < Me.Private_best.MinPriority))
            'N.B. queue is not empty, so Pop() is safe.
            Dim tempNode As KdNode(Of T) = Me.Private_queue.Top
            ' The enclosing loop runs while the nearest queued region is closer than the best
            ' candidate. When it stops, MinItem is final, which is why results come in order.
            Me.Private_queue.Pop()
            Do While (Not tempNode.IsLeaf)

                'determine which branch to take
                Dim neighbourNode1 As KdNode(Of T)
                Dim neighbourNode2 As KdNode(Of T)
                ' Same tie rule as Insert: equal to the split value goes low.
                If (Me.Private_point(tempNode._splitDimension) > tempNode._splitValue) Then
                    'we should take the right branch; the left gets stored in the queue
                    neighbourNode1 = tempNode._highChild
                    neighbourNode2 = tempNode._lowChild
                Else
                    'we should take the left branch; the right gets stored in the queue
                    neighbourNode1 = tempNode._lowChild
                    neighbourNode2 = tempNode._highChild
                End If

                ' do a "minimum distance from point to kdnode region" calculation in each
                ' dimension
                Dim distToRect1 As Double = Me.Private_metric.DistanceToRectangle(Me.Private_point, neighbourNode2._minBounds, neighbourNode2._maxBounds)

                ' if this distance is too high (beyond the maximum search radius),
                ' we drop the stored branch
                If ((Me.Private_maxSearchRadius >= 0) AndAlso (distToRect1 > Me.Private_maxSearchRadius)) Then
                    ' the stored branch is out of range
                Else
                    ' any nodes in the queue MIGHT contain good solutions (we won't know until we explore them)
                    ' if we have not found enough neighbors, we always take the queue item
                    ' if we have found enough items, we only take it if the best item in
                    ' the queue is closer than the worst nearest neighbor
                    If ((Me.Private_best.Count < Me.Private_nodeCountToCheck) OrElse (distToRect1 <= Me.Private_best.SecondPriority)) Then Me.Private_queue.Push(distToRect1, neighbourNode2)
                End If
                ' The search goes on into the nearer side. The far side waits in the queue, ranked
                ' by its box distance.
                tempNode = neighbourNode1
            Loop

            ' we have found the nearest leaf to the target point.  What's in it?
            If (tempNode._boundsStable) Then
                ' all points of this leaf are at the same position, so one distance serves them all

                Dim distToPoint As Double = Me.Private_metric.Distance(tempNode._points(0), Me.Private_point)

                ' if this distance is too high (beyond the maximum search radius),
                ' we drop this node
                If ((Me.Private_maxSearchRadius >= 0) AndAlso (distToPoint >= Me.Private_maxSearchRadius)) Then
                    ' The whole leaf is skipped, because every point in it has this same distance.
                    ' Points exactly on the radius are excluded, while queued regions exactly on
                    ' the radius are kept.
                    Continue Do
                End If
                ' SecondPriority is the largest distance kept, so a leaf is only taken if it is at
                ' least as close.
                If ((Me.Private_best.Count < Me.Private_nodeCountToCheck) OrElse (distToPoint <= Me.Private_best.SecondPriority)) Then
                    For nodeIndex As Integer = 0 To tempNode.Count - 1 Step 1
                        ' Once the candidate list is full, each item replaces the current
                        ' farthest.
                        If (Me.Private_best.Count = Me.Private_nodeCountToCheck) Then
                            'we already have this many neighbours
                            Me.Private_best.ReplaceSecond(distToPoint, tempNode._items(nodeIndex))
                        Else
                            'we dont have enough neighbours, so just append
                            Me.Private_best.Insert(distToPoint, tempNode._items(nodeIndex))
                        End If
                    Next
                End If
            Else
                ' do a linear search through the points of this leaf
                For nodeIndex As Integer = 0 To tempNode.Count - 1 Step 1
                    ' The distance is computed once per point against the copied query point.
                    Dim distToPoint As Double = Me.Private_metric.Distance(tempNode._points(nodeIndex), Me.Private_point)

                    ' if this distance is too high (beyond the maximum search radius),
                    ' we drop this point
                    If ((Me.Private_maxSearchRadius >= 0) AndAlso (distToPoint >= Me.Private_maxSearchRadius)) Then
                        ' don't process this point.
                        Continue For
                    End If

                    If ((Me.Private_best.Count < Me.Private_nodeCountToCheck)) Then
                        'we dont have enough neighbours, so just append
                        Me.Private_best.Insert(distToPoint, tempNode._items(nodeIndex))

                    ElseIf (distToPoint < Me.Private_best.SecondPriority) Then
                        ' A point that only ties the farthest candidate does not replace it here,
                        ' unlike the stable-leaf branch.
                        Me.Private_best.ReplaceSecond(distToPoint, tempNode._items(nodeIndex))
                    End If

                Next
            End If
        Loop

        ' did we find something?
        If (Me.Private_best.Count = 0) Then
            'no neighbours nearby
            Return False
        End If

        ' setup next iterator value.
        Me.Private_nodeCountToCheck -= 1
        ' The nearest remaining candidate becomes current. It is removed so the next call
        ' continues with the rest.
        Me.Private_dist = Me.Private_best.MinPriority
        Me.Private_value = Me.Private_best.MinItem
        Me.Private_best.RemoveMin()
        Return True

    End Function

#Region "IEnumerator Members"

    ''' <summary>
    ''' Reset the iterator status to the beginning.
    ''' </summary>
    Friend Sub Reset() Implements System.Collections.IEnumerator.Reset
        ' Rebuilds the search from the root with the original cap, limited again by the tree's
        ' current count.
        Me.Private_nodeCountToCheck = Math.Min(Me.Private_maxNodeCountToCheck, Me.Private_bestNode.Count)
        Me.Private_dist = -1
        Me.Private_best = New MinMaxHeap(Of T)()
        Me.Private_queue = New MinHeap(Of KdNode(Of T))()
        Me.Private_queue.Push(0, Me.Private_bestNode)
    End Sub

    ''' <summary>
    ''' Gets the current neighbour.
    ''' </summary>
    Private ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Same item as CurrentItem, boxed as Object.
            Return Me.Private_value
        End Get
    End Property

    ''' <summary>
    ''' Gets the distance of the current neighbour.
    ''' </summary>
    Friend ReadOnly Property Distance() As Double
        Get
            ' -1 before the first MoveNext and after Reset.
            Return Me.Private_dist
        End Get
    End Property

    ''' <summary>
    ''' Gets the value of the current neighbour.
    ''' </summary>
    Friend ReadOnly Property CurrentItem() As T
        Get
            Return Me.Private_value
        End Get
    End Property

#End Region

End Class
End Namespace
