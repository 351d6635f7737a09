Namespace DataAccess
''' <summary>
''' Euclidean distances for KdTree searches. The point distance and the distance to a node's box
''' use the same scale, so both can be compared with one search radius (in map units).
''' </summary>
Friend Class DistanceMetric

    Friend Overridable Function Distance(ByVal p1 As Double(), ByVal p2 As Double()) As Double
        Dim dSum As Double = 0
        For i As Integer = 0 To p1.Length - 1
            dSum += (p1(i) - p2(i)) * (p1(i) - p2(i))
        Next
        Return Math.Sqrt(dSum)
    End Function

    ''' <summary>
    ''' Minimum distance from the point to the box given by its lower and upper bounds; 0 inside.
    ''' </summary>
    Friend Overridable Function DistanceToRectangle(ByVal point As Double(), ByVal minBounds As Double(), ByVal maxBounds As Double()) As Double
        Dim dSum As Double = 0
        For i As Integer = 0 To point.Length - 1
            Dim d As Double = 0
            If point(i) > maxBounds(i) Then
                d = point(i) - maxBounds(i)
            ElseIf point(i) < minBounds(i) Then
                d = minBounds(i) - point(i)
            End If
            dSum += d * d
        Next
        Return Math.Sqrt(dSum)
    End Function

End Class
End Namespace
