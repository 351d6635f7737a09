' Groups the three strings that name one item, a name, an alias and a description, each of which
' can be set on its own.
Namespace DataAccess
Friend Class NameSet

    Protected _name As String
    Protected _alias As String
    Protected _description As String

    ''' <summary>
    ''' Leaves all three strings Nothing.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal nameValue As String, ByVal aliasValue As String, ByVal descriptionValue As String)

        _name = nameValue
        _alias = aliasValue
        _description = descriptionValue

    End Sub

    Friend Property Name() As String
        Get
            Return (_name)
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Alias is a reserved word in Visual Basic.
    ''' </summary>
    Friend Property [Alias]() As String
        Get
            Return (_alias)
        End Get
        Set(ByVal value As String)
            _alias = value
        End Set
    End Property

    Friend Property Description() As String
        Get
            Return (_description)
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

End Class
End Namespace
