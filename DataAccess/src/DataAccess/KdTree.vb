' Root of the k-d tree, using buckets of 24 points unless a capacity is given. Nearest returns a
' NearestNeighbour enumerator that yields up to maxReturned items in order of increasing distance
' from the point.
Namespace DataAccess
''' <summary>
''' Root of a KD-Tree, with nearest neighbour searches.
''' </summary>
Friend Class KdTree(Of T)
    Inherits KdNode(Of T)

    Friend Sub New(ByVal dimensions As Integer)
        MyBase.New(dimensions, 24)
    End Sub

    Friend Sub New(ByVal dimensions As Integer, ByVal bucketCapacity As Integer)
        MyBase.New(dimensions, bucketCapacity)
    End Sub

    ''' <summary>
    ''' A maxDistance of -1 means no radius limit.
    ''' </summary>
    Friend Function Nearest(ByVal point As Double(), ByVal maxReturned As Integer, Optional ByVal maxDistance As Double = -1) As AlneRix.NearestNeighbour(Of T)
        Dim metric As DistanceMetric = New DefaultDistanceMetric()
        Return Nearest(point, metric, maxReturned, maxDistance)
    End Function

    Friend Function Nearest(ByVal point As Double(), ByVal metric As DistanceMetric, ByVal maxReturned As Integer, ByVal maxDistance As Double) As AlneRix.NearestNeighbour(Of T)
        Return New AlneRix.NearestNeighbour(Of T)(Me, point, metric, maxReturned, maxDistance)
    End Function
End Class
End Namespace
