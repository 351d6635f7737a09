' Ties a MeasureTuple point to an integer DataId and untyped Data.
Namespace DataAccess
Friend Class PointRecord

    Public Property Point As MeasureTuple
    Public Property DataId As Integer
    Public Property Data As Object

End Class
End Namespace
