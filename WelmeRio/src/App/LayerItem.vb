Imports WelmeRio
Namespace Global.App
    Class LayerItem
        Protected _source As LayerSource
        ''' <summary>
        ''' This defaults to 0 and is never range-checked, so a negative or out-of-range value is
        ''' kept as given. The empty constructor also leaves _source Nothing.
        ''' </summary>
        Protected _index As Integer
        Friend Sub New()
        End Sub
        Friend Sub New(ByVal source As LayerSource, ByVal index As Integer)
            _source = source
            _index = index
        End Sub
        Friend Property Source() As LayerSource
            Get
                Return _source
            End Get

            Set(ByVal value As LayerSource)
                _source = value
            End Set
        End Property

        Friend Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                ' Like the constructor, this stores any value without a bounds check.
                _index = value
            End Set
        End Property

    End Class
End Namespace
