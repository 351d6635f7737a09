' Adds nothing to DistanceMetric; KdTree.Nearest uses it when no metric is given.
Namespace DataAccess
Friend Class DefaultDistanceMetric
    Inherits DistanceMetric

End Class
End Namespace
