Namespace DataAccess
''' <summary>
''' A box with a caption. As with BoundingBox, edges are stored as given and their axis direction is
''' left to the caller.
''' </summary>
Friend Class StyleBox

    ''' <summary>
    ''' StyleBox has the same four edges as BoundingBox but does not inherit from it, so a StyleBox
    ''' cannot be passed where a BoundingBox is expected.
    ''' </summary>
    Protected _left As Double
    Protected _top As Double
    Protected _right As Double
    Protected _bottom As Double
    ''' <summary>
    ''' Caption has no length limit and is Nothing after the parameterless constructor.
    ''' </summary>
    Protected _caption As String

    ''' <summary>
    ''' All four edges are 0 and Caption is Nothing.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run left, top, right, bottom, then caption, the same edge order as BoundingBox.
    ''' </summary>
    Friend Sub New(ByVal leftValue As Double, ByVal topValue As Double, ByVal rightValue As Double, ByVal bottomValue As Double, ByVal captionValue As String)

        _left = leftValue
        _top = topValue
        _right = rightValue
        _bottom = bottomValue
        _caption = captionValue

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

    Friend Property Caption() As String
        Get
            Return (_caption)
        End Get
        Set(ByVal value As String)
            _caption = value
        End Set
    End Property

End Class
End Namespace
