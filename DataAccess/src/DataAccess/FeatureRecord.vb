Namespace DataAccess
''' <summary>
''' Holds an OGR feature reference with display state. The parameterless constructor leaves Feature
''' as Nothing, Visible and Selected False, and Order 0.
''' </summary>
Friend Class FeatureRecord

    ''' <summary>
    ''' Visible and Selected are separate flags with no link between them, so a record can be
    ''' selected while hidden.
    ''' </summary>
    Protected _visible As Boolean
    Protected _selected As Boolean
    ''' <summary>
    ''' Order is an unchecked Integer, so duplicate or negative values are stored as given.
    ''' </summary>
    Protected _order As Integer

    ''' <summary>
    ''' Only the reference to the OGR feature is held. This class neither copies it nor disposes it,
    ''' so whoever created the feature manages its lifetime.
    ''' </summary>
    Protected _feature As OSGeo.OGR.Feature


    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments run feature, visible, selected, order.
    ''' </summary>
    Friend Sub New(ByVal featureValue As OSGeo.OGR.Feature, ByVal visibleValue As Boolean, ByVal selectedValue As Boolean, ByVal orderValue As Integer)

        _feature = featureValue
        _visible = visibleValue
        _selected = selectedValue
        _order = orderValue

    End Sub

    Friend Property Feature() As OSGeo.OGR.Feature
        Get
            Return (_feature)
        End Get
        Set(ByVal value As OSGeo.OGR.Feature)
            _feature = value
        End Set
    End Property

    Friend Property Visible() As Boolean
        Get
            Return (_visible)
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Friend Property Selected() As Boolean
        Get
            Return (_selected)
        End Get
        Set(ByVal value As Boolean)
            _selected = value
        End Set
    End Property

    Friend Property Order() As Integer
        Get
            Return (_order)
        End Get
        Set(ByVal value As Integer)
            _order = value
        End Set
    End Property

End Class
End Namespace
