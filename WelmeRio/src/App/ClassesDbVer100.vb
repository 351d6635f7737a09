Namespace Global.App
    ''' <summary>
    ''' The geometry type names RemoveExactDuplicatesWizard compares with LayerService.GetLayerGeoType:
    ''' the GeoType names that function returns.
    ''' </summary>
    Friend Module ClassesDbVer100
        Friend ReadOnly PointGeoType As String = GeoCore.GeoType.Point.ToString()
        Friend ReadOnly MultiPointGeoType As String = GeoCore.GeoType.Multipoint.ToString()
        Friend ReadOnly LineGeoType As String = GeoCore.GeoType.Polyline.ToString()
        Friend ReadOnly PolygonGeoType As String = GeoCore.GeoType.Polygon.ToString()
    End Module
End Namespace
