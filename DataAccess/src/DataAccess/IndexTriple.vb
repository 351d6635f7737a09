' Holds three integers, First, Second and Third, set together by the constructor and each readable
' and writable on its own; the class gives them no fixed meaning or range.
Namespace DataAccess
Friend Class IndexTriple
    Protected _first As Integer
    Protected _second As Integer
    Protected _third As Integer

    Public Sub New(ByVal first As Integer, ByVal second As Integer, ByVal third As Integer)
        _first = first
        _second = second
        _third = third
    End Sub

    Public Property First() As Integer
        Get
            Return _first
        End Get
        Set(ByVal value As Integer)
            _first = value
        End Set
    End Property

    Public Property Second() As Integer
        Get
            Return _second
        End Get
        Set(ByVal value As Integer)
            _second = value
        End Set
    End Property

    Public Property Third() As Integer
        Get
            Return _third
        End Get
        Set(ByVal value As Integer)
            _third = value
        End Set
    End Property
End Class
End Namespace
