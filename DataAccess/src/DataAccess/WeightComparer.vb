' Orders WeightedSample instances by ascending Weight for generic sorting; Compare does the work,
' and compare1 only exposes it through IComparer.
Namespace DataAccess
Friend Class WeightComparer
    Implements IComparer(Of WeightedSample)

    Friend Function Compare(ByVal d1 As WeightedSample, ByVal d2 As WeightedSample) As Integer
        If d1.Weight = d2.Weight Then Return 0
        If d1.Weight < d2.Weight Then Return -1
        Return 1
    End Function

    Private Function compare1(ByVal d1 As WeightedSample, ByVal d2 As WeightedSample) As Integer Implements System.Collections.Generic.IComparer(Of WeightedSample).Compare
        Return Me.Compare(d1, d2)
    End Function
End Class
End Namespace
