' Holds vertex lists as the parts of a polygon, plus a part count stored separately.
Namespace DataAccess
Friend Class PolygonParts

    Protected _partCount As Integer
    Protected _parts As List(Of List(Of Vertex))

    Public Sub New()

        _partCount = 0
        _parts = New List(Of List(Of Vertex))

    End Sub

    ''' <summary>
    ''' Stores firstPart as the only list entry but takes countValue as given, so PartCount can be 3
    ''' while Parts holds one element until callers add the rest.
    ''' </summary>
    Public Sub New(ByVal countValue As Integer, ByRef firstPart As List(Of Vertex))

        _partCount = countValue
        _parts = New List(Of List(Of Vertex))
        _parts.Add(firstPart)

    End Sub

    Public Property PartCount() As Integer
        Get
            Return (_partCount)
        End Get
        Set(ByVal value As Integer)
            _partCount = value
        End Set
    End Property

    Public Property Parts() As List(Of List(Of Vertex))
        Get
            Return (_parts)
        End Get
        Set(ByVal value As List(Of List(Of Vertex)))
            _parts = value
        End Set
    End Property

End Class
End Namespace
