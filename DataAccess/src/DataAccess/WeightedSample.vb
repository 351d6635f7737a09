' Pairs a row and column index with a Double weight, all mutable; WeightComparer sorts instances
' by that weight in ascending order.
Namespace DataAccess
Friend Class WeightedSample
    Protected _row As Integer
    Protected _column As Integer
    Protected _weight As Double

#Region "public class "
    ''' <summary>
    ''' The parameterless form starts at row 0, column 0 and weight 0, so the properties can be
    ''' filled in afterwards.
    ''' </summary>
    Public Sub New()
        _row = 0
        _column = 0
        _weight = 0
    End Sub

    Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal weight As Double)
        _row = row
        _column = column
        _weight = weight
    End Sub

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property

    Public Property Weight() As Double
        Get
            Return _weight
        End Get
        Set(ByVal value As Double)
            _weight = value
        End Set
    End Property

#End Region

End Class
End Namespace
