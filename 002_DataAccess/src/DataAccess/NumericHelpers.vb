Namespace DataAccess
    Friend NotInheritable Class NumericHelpers

        ''' <summary>
        ''' The private constructor prevents instances from being created.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class
End Namespace
