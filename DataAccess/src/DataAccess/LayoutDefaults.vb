' A class with no members; its private constructor keeps it from being instantiated.
Namespace DataAccess
Friend NotInheritable Class LayoutDefaults

    Private Sub New()
    End Sub

End Class
End Namespace
