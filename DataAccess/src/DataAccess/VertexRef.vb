' Value-type pair of vertex number and data id; assigning one copies both fields.
Namespace DataAccess
Friend Structure VertexRef

    Public Property Vertex As Integer
    Public Property DataId As Integer

    Public Sub New(ByVal p_vertex As Integer, ByVal p_dataId As Integer)
        Vertex = p_vertex
        DataId = p_dataId
    End Sub

End Structure
End Namespace
