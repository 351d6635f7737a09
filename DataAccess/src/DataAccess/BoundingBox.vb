Namespace DataAccess
''' <summary>
''' Edges are stored as given. Whether Top is above or below Bottom depends on the caller's axis
''' direction.
''' </summary>
Friend Class BoundingBox

    ''' <summary>
    ''' Each edge is a plain Double with no ordering rule, so Left may exceed Right. Nothing here
    ''' computes a width or a height.
    ''' </summary>
    Protected _left As Double
    Protected _top As Double
    Protected _right As Double
    Protected _bottom As Double

    ''' <summary>
    ''' All four edges start at 0, giving a zero-size box at the origin.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run left, top, right, bottom. Envelope instead takes MinX, MaxX, MinY, MaxY, so
    ''' mixing the two orders swaps edges without any error.
    ''' </summary>
    Friend Sub New(ByVal leftValue As Double, ByVal topValue As Double, ByVal rightValue As Double, ByVal bottomValue As Double)

        _left = leftValue
        _top = topValue
        _right = rightValue
        _bottom = bottomValue

    End Sub

    Friend Property Left() As Double
        Get
            Return (_left)
        End Get
        Set(ByVal value As Double)
            _left = value
        End Set
    End Property

    Friend Property Top() As Double
        Get
            Return (_top)
        End Get
        Set(ByVal value As Double)
            _top = value
        End Set
    End Property

    Friend Property Right() As Double
        Get
            Return (_right)
        End Get
        Set(ByVal value As Double)
            _right = value
        End Set
    End Property

    Friend Property Bottom() As Double
        Get
            Return (_bottom)
        End Get
        Set(ByVal value As Double)
            _bottom = value
        End Set
    End Property

End Class
End Namespace
