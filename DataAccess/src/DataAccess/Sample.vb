' Holds a row and column index with a single-precision weight, each settable after construction;
' unlike WeightedSample, it stores the weight as Single and has no parameterless constructor.
Namespace DataAccess
Friend Class Sample
    Protected _row As Integer
    Protected _column As Integer
    Protected _weight As Single

    Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal weight As Single)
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

    Public Property Weight() As Single
        Get
            Return _weight
        End Get
        Set(ByVal value As Single)
            _weight = value
        End Set
    End Property
End Class
End Namespace
