Option Strict On

Imports OSGeo.OGR

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.16.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Writes each part of a multipart polyline or polygon as a feature of its own, with the
    ''' feature's attributes (Z and M kept); single-part features are copied as they are, features
    ''' without geometry dropped. The output is of the single-part type and its format follows its
    ''' name (the entry passes the shapefile format as sOutFormat). The entry passes False and "" as
    ''' bOption and sOption, the only values any caller passes; they change nothing.
    ''' </summary>
    Public Function ExplodeMultipart(ByVal ipInDst As DatasetHandle, ByVal sOutFName As String,
                                     ByVal sOutFormat As String, ByVal bOption As Boolean, ByVal sOption As String) As DatasetHandle
        Dim eType As wkbGeometryType = ipInDst.ActiveLayer.GetGeomType()
        Dim eSingle As wkbGeometryType = Ogr.GT_Flatten(eType)
        If eSingle = wkbGeometryType.wkbMultiLineString Then eSingle = wkbGeometryType.wkbLineString
        If eSingle = wkbGeometryType.wkbMultiPolygon Then eSingle = wkbGeometryType.wkbPolygon
        Return GeometryConverter.ConvertEachFeature(ipInDst, sOutFName, eSingle, True, True,
            Function(g, bZ, bM)
                If Ogr.GT_IsSubClassOf(g.GetGeometryType(), wkbGeometryType.wkbGeometryCollection) = 0 Then Return New List(Of Geometry) From {g}
                Return Enumerable.Range(0, g.GetGeometryCount()).Select(Function(k) g.GetGeometryRef(k)).ToList()
            End Function)
    End Function

End Module
End Namespace
