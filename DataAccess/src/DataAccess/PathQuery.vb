' Holds from and to VertexRef endpoints plus a sequence of GalneVio.PolylineResult values.
Namespace DataAccess
Friend Class PathQuery

    Public Property FromSource As VertexRef
    Public Property ToSource As VertexRef
    Public Property Path As IEnumerable(Of GalneVio.PolylineResult)

End Class
End Namespace
