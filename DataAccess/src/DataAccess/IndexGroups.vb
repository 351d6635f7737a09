' Holds integer indices grouped into sublists, together with a group count.
Namespace DataAccess
Friend Class IndexGroups

    Protected _groupCount As Integer
    Protected _groups As List(Of List(Of Integer))

    Public Sub New()

        _groupCount = 0
        _groups = New List(Of List(Of Integer))

    End Sub

    ''' <summary>
    ''' GroupCount is stored apart from Groups.Count and nothing keeps the two in step. The list
    ''' passed in is stored as it is, so later edits the caller makes to it show here too.
    ''' </summary>
    Public Sub New(ByVal countValue As Integer, ByRef groupsValue As List(Of List(Of Integer)))

        _groupCount = countValue
        _groups = groupsValue

    End Sub

    Public Property GroupCount() As Integer
        Get
            Return (_groupCount)
        End Get
        Set(ByVal value As Integer)
            _groupCount = value
        End Set
    End Property

    Public Property Groups() As List(Of List(Of Integer))
        Get
            Return (_groups)
        End Get
        Set(ByVal value As List(Of List(Of Integer)))
            _groups = value
        End Set
    End Property

End Class
End Namespace
