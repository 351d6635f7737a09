Namespace DataAccess
''' <summary>
''' No check ties Min, Max, Mean, Spread and Count together; they are stored exactly as passed.
''' </summary>
Friend Class MeasureRecord

    ''' <summary>
    ''' Min and Max are not ordered here, so a Min larger than Max is stored as given.
    ''' </summary>
    Protected _min As Double
    Protected _max As Double
    ''' <summary>
    ''' Mean is never recomputed from Min, Max or Count. Changing one of these through its property
    ''' leaves the others stale.
    ''' </summary>
    Protected _mean As Double
    Protected _spread As Double
    ''' <summary>
    ''' Count is an Integer, and zero or negative counts are accepted.
    ''' </summary>
    Protected _count As Integer

    ''' <summary>
    ''' All five values are 0, so a Min, Max or Mean of 0 cannot be told apart from a value that was
    ''' never set.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' This form leaves Spread at 0.
    ''' </summary>
    Friend Sub New(ByVal minValue As Double, ByVal maxValue As Double, ByVal meanValue As Double, ByVal countValue As Integer)

        _min = minValue
        _max = maxValue
        _mean = meanValue
        _count = countValue

    End Sub

    ''' <summary>
    ''' Count is the fifth argument here and the fourth in the other form. A call such as New(1.0,
    ''' 2.0, 1.5, 3) resolves to the four-argument form and sets Count to 3, with Spread left at 0.
    ''' </summary>
    Friend Sub New(ByVal minValue As Double, ByVal maxValue As Double, ByVal meanValue As Double, ByVal spreadValue As Double, ByVal countValue As Integer)

        _min = minValue
        _max = maxValue
        _mean = meanValue
        _spread = spreadValue
        _count = countValue

    End Sub

    Friend Property Min() As Double
        Get
            Return (_min)
        End Get
        Set(ByVal value As Double)
            _min = value
        End Set
    End Property

    Friend Property Max() As Double
        Get
            Return (_max)
        End Get
        Set(ByVal value As Double)
            _max = value
        End Set
    End Property

    Friend Property Mean() As Double
        Get
            Return (_mean)
        End Get
        Set(ByVal value As Double)
            _mean = value
        End Set
    End Property

    Friend Property Spread() As Double
        Get
            Return (_spread)
        End Get
        Set(ByVal value As Double)
            _spread = value
        End Set
    End Property

    Friend Property Count() As Integer
        Get
            Return (_count)
        End Get
        Set(ByVal value As Integer)
            _count = value
        End Set
    End Property

End Class
End Namespace
