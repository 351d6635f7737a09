Namespace DataAccess
''' <summary>
''' A holder for up to five Double values. Constructors with fewer arguments leave the rest at 0, so
''' a stored 0 cannot be told apart from a missing value. LineSegment and LabelPoint use First as X
''' and Second as Y.
''' </summary>
Friend Class MeasureTuple

    ''' <summary>
    ''' The five slots are positional. Their meaning is decided by the classes that use them, such
    ''' as LabelPoint, not by this class.
    ''' </summary>
    Protected _first As Double
    Protected _second As Double
    Protected _third As Double
    Protected _fourth As Double
    Protected _fifth As Double

    ''' <summary>
    ''' All five slots are 0.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Sets First and Second, which is enough for an X and Y position.
    ''' </summary>
    Friend Sub New(ByVal firstValue As Double, ByVal secondValue As Double)

        _first = firstValue
        _second = secondValue

    End Sub

    ''' <summary>
    ''' Each longer constructor fills one more slot in order. Fifth can be set without First through
    ''' Fourth only through its property afterwards.
    ''' </summary>
    Friend Sub New(ByVal firstValue As Double, ByVal secondValue As Double, ByVal thirdValue As Double)

        _first = firstValue
        _second = secondValue
        _third = thirdValue

    End Sub

    Friend Sub New(ByVal firstValue As Double, ByVal secondValue As Double, ByVal thirdValue As Double, ByVal fourthValue As Double)

        _first = firstValue
        _second = secondValue
        _third = thirdValue
        _fourth = fourthValue

    End Sub

    Friend Sub New(ByVal firstValue As Double, ByVal secondValue As Double, ByVal thirdValue As Double, ByVal fourthValue As Double, ByVal fifthValue As Double)

        _first = firstValue
        _second = secondValue
        _third = thirdValue
        _fourth = fourthValue
        _fifth = fifthValue

    End Sub

    ''' <summary>
    ''' These setters change a shared tuple in place, so every LabelPoint that holds the same
    ''' instance sees the new value.
    ''' </summary>
    Friend Property First As Double
        Get
            Return (_first)
        End Get
        Set(ByVal value As Double)
            _first = value
        End Set
    End Property

    Friend Property Second As Double
        Get
            Return (_second)
        End Get
        Set(ByVal value As Double)
            _second = value
        End Set
    End Property

    Friend Property Third As Double
        Get
            Return (_third)
        End Get
        Set(ByVal value As Double)
            _third = value
        End Set
    End Property

    Friend Property Fourth As Double
        Get
            Return (_fourth)
        End Get
        Set(ByVal value As Double)
            _fourth = value
        End Set
    End Property

    Friend Property Fifth As Double
        Get
            Return (_fifth)
        End Get
        Set(ByVal value As Double)
            _fifth = value
        End Set
    End Property

End Class
End Namespace
