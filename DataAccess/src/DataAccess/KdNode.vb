' Stores points with attached items in a bucketed k-d tree. Insert walks down the branch nodes by
' comparing one coordinate with each split value, widening bounds and counts on the way, then adds
' the point to a leaf's bucket. A full bucket either splits into two children at the midpoint of
' its widest dimension or, when no split is possible, doubles its capacity. NearestNeighbour reads
' the bounds to prune branches and reads _boundsStable to use one distance for a whole leaf.
Namespace DataAccess
''' <summary>
''' A node of a KD-Tree: a leaf holds points in a bucket, a branch splits the space in two.
''' </summary>
Friend Class KdNode(Of T)
    Protected Friend _dimensions As Integer
    Protected Friend _bucketSize As Integer
    ''' <summary>
    ''' Nothing on branch nodes, which is how IsLeaf tells them apart.
    ''' </summary>
    Protected Friend _points As Double()()
    Protected Friend _items As T()
    Protected Friend _lowChild As KdNode(Of T)
    Protected Friend _highChild As KdNode(Of T)
    Protected Friend _splitDimension As Integer
    Protected Friend _splitValue As Double
    Protected Friend _minBounds As Double()
    Protected Friend _maxBounds As Double()
    ''' <summary>
    ''' Starts True and is cleared by ExtendBounds when a point widens a bound or brings NaN into a
    ''' dimension that was not NaN; nothing sets it back to True.
    ''' </summary>
    Protected Friend _boundsStable As Boolean
    Private _count As Integer

    Protected Sub New(ByVal dimensions As Integer, ByVal bucketSize As Integer)
        _dimensions = dimensions
        _bucketSize = bucketSize
        Count = 0
        _boundsStable = True
        ' Upper bound bucketSize gives bucketSize+1 slots, so AddLeafPoint acts when Count reaches
        ' Length-1; with the default of 24 the arrays hold 25 and the check fires at the 24th
        ' point.
        _points = New Double(bucketSize)() {}
        _items = New T(bucketSize) {}
    End Sub

    ''' number of points below this node
    Friend Property Count() As Integer
        Get
            Return _count
        End Get
        Private Set(ByVal value As Integer)
            _count = value
        End Set
    End Property

    Friend ReadOnly Property IsLeaf() As Boolean
        Get
            Return _points IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Insert a point and its value, walking down to the leaf that holds it.
    ''' </summary>
    Friend Sub Insert(ByVal point As Double(), ByVal value As T)
        Dim cursor As KdNode(Of T) = Me
        Do While Not cursor.IsLeaf
            cursor.ExtendBounds(point)
            cursor.Count += 1
            ' A point equal to the split value goes low, the same rule SplitLeafNode and
            ' NearestNeighbour use, so lookups follow the path insertion took.
            If point(cursor._splitDimension) > cursor._splitValue Then
                cursor = cursor._highChild
            Else
                cursor = cursor._lowChild
            End If
        Loop
        cursor.AddLeafPoint(point, value)
    End Sub

    Private Sub AddLeafPoint(ByVal point As Double(), ByVal value As T)
        _points(Count) = point
        _items(Count) = value
        ExtendBounds(point)
        Count += 1
        ' After a leaf doubles from 25 to 50 slots, this test fires again at 49 points.
        If Count = _points.Length - 1 Then
            If CalculateSplit() Then
                SplitLeafNode()
            Else
                IncreaseLeafCapacity()
            End If
        End If
    End Sub

    Private Function CheckBounds(ByVal point As Double()) As Boolean
        For i As Integer = 0 To _dimensions - 1
            If point(i) > _maxBounds(i) Then Return False
            If point(i) < _minBounds(i) Then Return False
        Next
        Return True
    End Function

    Private Sub ExtendBounds(ByVal point As Double())
        ' The first point sets both bounds; only the first _dimensions coordinates are copied.
        If _minBounds Is Nothing Then
            _minBounds = New Double(_dimensions - 1) {}
            _maxBounds = New Double(_dimensions - 1) {}
            Array.Copy(point, _minBounds, _dimensions)
            Array.Copy(point, _maxBounds, _dimensions)
        Else
            For i As Integer = 0 To _dimensions - 1
                If Double.IsNaN(point(i)) Then
                    ' A NaN coordinate turns both bounds of that dimension into NaN.
                    If Not Double.IsNaN(_minBounds(i)) OrElse Not Double.IsNaN(_maxBounds(i)) Then _boundsStable = False
                    _minBounds(i) = Double.NaN
                    _maxBounds(i) = Double.NaN
                ElseIf _minBounds(i) > point(i) Then
                    _minBounds(i) = point(i)
                    _boundsStable = False
                ElseIf _maxBounds(i) < point(i) Then
                    _maxBounds(i) = point(i)
                    _boundsStable = False
                End If
            Next
        End If
    End Sub

    Private Sub IncreaseLeafCapacity()
        Array.Resize(_points, _points.Length * 2)
        Array.Resize(_items, _items.Length * 2)
    End Sub

    Private Function CalculateSplit() As Boolean
        If _boundsStable Then
            Return False
        Else
            ' split along the widest dimension
            Dim width As Double = 0
            For i As Integer = 0 To _dimensions - 1
                Dim delta As Double = _maxBounds(i) - _minBounds(i)
                ' A NaN dimension counts as zero width, so it is never chosen for a split.
                If Double.IsNaN(delta) Then delta = 0
                If delta > width Then
                    _splitDimension = i
                    width = delta
                End If
            Next
            ' Zero width means no dimension can separate the points, so the caller grows the
            ' bucket instead.
            If width = 0 Then
                Return False
            Else
                ' The midpoint of bounds 2 and 6 is 4, so points at or below 4 go low and the rest
                ' go high. Adding bounds near the Double limits can overflow to infinity, which
                ' the next lines clamp.
                _splitValue = (_minBounds(_splitDimension) + _maxBounds(_splitDimension)) * 0.5
                If _splitValue = Double.PositiveInfinity Then
                    _splitValue = Double.MaxValue
                ElseIf _splitValue = Double.NegativeInfinity Then
                    _splitValue = Double.MinValue
                End If
                ' When the bounds are adjacent doubles, the midpoint rounds to the maximum and
                ' would send every point low; using the minimum keeps both children non-empty.
                If _splitValue = _maxBounds(_splitDimension) Then _splitValue = _minBounds(_splitDimension)
                Return True
            End If
        End If
    End Function

    Private Sub SplitLeafNode()
        _highChild = New KdNode(Of T)(_dimensions, _bucketSize)
        _lowChild = New KdNode(Of T)(_dimensions, _bucketSize)
        ' Points go back through AddLeafPoint so that each child builds its own bounds and count,
        ' while this node keeps its Count as the total below it.
        For i As Integer = 0 To Count - 1
            Dim point As Double() = _points(i)
            Dim value As T = _items(i)
            If point(_splitDimension) > _splitValue Then
                _highChild.AddLeafPoint(point, value)
            Else
                _lowChild.AddLeafPoint(point, value)
            End If
        Next
        ' Clearing the arrays makes this node a branch for IsLeaf.
        _points = Nothing
        _items = Nothing
    End Sub
End Class
End Namespace
