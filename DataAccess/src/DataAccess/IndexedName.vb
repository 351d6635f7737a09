Namespace DataAccess
''' <summary>
''' Pairs an Integer index with a name; neither is checked.
''' </summary>
Friend Class IndexedName

    ''' <summary>
    ''' The parameterless constructor leaves Index at 0 and Name as Nothing, so a default instance
    ''' looks like index 0.
    ''' </summary>
    Protected _index As Integer
    Protected _name As String

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Index is not tied to a position in any list, so two instances may share the same index or
    ''' name.
    ''' </summary>
    Friend Sub New(ByVal indexValue As Integer, ByVal nameValue As String)

        _index = indexValue
        _name = nameValue

    End Sub

    Friend Property Index() As Integer
        Get
            Return (_index)
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Friend Property Name() As String
        Get
            Return (_name)
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

End Class
End Namespace
