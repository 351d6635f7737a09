Namespace DataAccess
    Friend NotInheritable Class NumericHelpers

        ''' <summary>
        ''' The private constructor prevents instances from being created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Compares a and b with the tolerance epsilon: 0 when they differ by at most epsilon,
        ''' otherwise -1 when a is smaller and 1 when it is larger.
        ''' </summary>
        Friend Shared Function CompareWithTolerance(ByVal a As Double, ByVal b As Double, ByVal epsilon As Double) As Integer
            If Math.Abs(a - b) <= epsilon Then Return 0
            Return If(a < b, -1, 1)
        End Function

    End Class
End Namespace
