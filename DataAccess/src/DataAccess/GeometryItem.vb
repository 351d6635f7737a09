' Two small holder classes each tie an integer index to a shape: GeometryItem to an OGR geometry
' and SegmentItem to a LineSegment. Neither checks the index, so its meaning and range are up to
' the callers.
Namespace DataAccess
Friend Class GeometryItem

    Protected _geometry As OSGeo.OGR.Geometry
    Protected _index As Integer

    ''' <summary>
    ''' The default constructor leaves the geometry Nothing and the index 0.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal geometryValue As OSGeo.OGR.Geometry, ByVal indexValue As Integer)

        _geometry = geometryValue
        _index = indexValue

    End Sub

    Friend Property Geometry() As OSGeo.OGR.Geometry
        Get
            Return (_geometry)
        End Get
        Set(ByVal value As OSGeo.OGR.Geometry)
            _geometry = value
        End Set
    End Property

    Friend Property Index() As Integer
        Get
            Return (_index)
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

End Class

Friend Class SegmentItem

    Protected _segment As LineSegment
    Protected _index As Integer

    ''' <summary>
    ''' As with GeometryItem's default, there is no segment and the index is 0.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal segmentValue As LineSegment, ByVal indexValue As Integer)

        _segment = segmentValue
        _index = indexValue

    End Sub

    Friend Property Segment() As LineSegment
        Get
            Return (_segment)
        End Get
        Set(ByVal value As LineSegment)
            _segment = value
        End Set
    End Property

    Friend Property Index() As Integer
        Get
            Return (_index)
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

End Class
End Namespace
