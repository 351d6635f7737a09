Namespace DataAccess
''' <summary>
''' Amount starts at 0, because the constructor sets only Inner.
''' </summary>
Friend Class TypedValue

    ''' <summary>
    ''' Inner is held by reference, so changes to the NetworkNode made through another holder show
    ''' up here.
    ''' </summary>
    Protected _inner As NetworkNode
    Protected _amount As Double


    ''' <summary>
    ''' There is no parameterless constructor, so a TypedValue always starts with the node that was
    ''' passed, even if that is Nothing.
    ''' </summary>
    Friend Sub New(ByVal innerValue As NetworkNode)

        _inner = innerValue

    End Sub

    Friend Property Inner() As NetworkNode
        Get
            Return (_inner)
        End Get
        Set(ByVal value As NetworkNode)
            _inner = value
        End Set
    End Property

    ''' <summary>
    ''' Amount is stored as set, with no range check.
    ''' </summary>
    Friend Property Amount() As Double
        Get
            Return (_amount)
        End Get
        Set(ByVal value As Double)
            _amount = value
        End Set
    End Property

End Class
End Namespace
