' Pairs an OGR geometry with an OGR feature so the two travel together; either one can be set at
' construction or later through its property.
Namespace DataAccess
Friend Class FeatureGeometry

    Protected _geometry As OSGeo.OGR.Geometry
    Protected _feature As OSGeo.OGR.Feature

    ''' <summary>
    ''' Leaves both references Nothing until the properties are set.
    ''' </summary>
    Friend Sub New()
    End Sub

    Friend Sub New(ByVal geometryValue As OSGeo.OGR.Geometry, ByVal featureValue As OSGeo.OGR.Feature)

        _geometry = geometryValue
        _feature = featureValue

    End Sub

    Friend Property Geometry() As OSGeo.OGR.Geometry
        Get
            Return (_geometry)
        End Get
        Set(ByVal value As OSGeo.OGR.Geometry)
            _geometry = value
        End Set
    End Property

    Friend Property Feature() As OSGeo.OGR.Feature
        Get
            Return (_feature)
        End Get
        Set(ByVal value As OSGeo.OGR.Feature)
            _feature = value
        End Set
    End Property

End Class
End Namespace
