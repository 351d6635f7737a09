Imports OSGeo.OGR

Namespace DataAccess
''' <summary>
''' Kind answers about an open dataset, in the vocabularies the entry points compare them with:
''' GetDatasetType gives the engine's type codes (string-table entries 324 point, 335 multipoint,
''' 773 line, 790 polygon; "" for a layer without geometry), GetGeometryType the OGR geometry name
''' ("Point", "LineString", "MultiPolygon" ...).
''' </summary>
Friend Module DatasetKind

    ''' <summary>
    ''' OGR geometry type without its Z/M flags: wkbPoint25D and wkbPointZM both give 1.
    ''' </summary>
    Private Function BaseType(ByVal ds As DatasetHandle) As Integer
        Return (CInt(ds.ActiveLayer.GetGeomType()) And &H7FFFFFFF) Mod 1000
    End Function

    Friend Function GetDatasetType(ByVal ds As DatasetHandle) As String
        Select Case BaseType(ds)
            Case wkbGeometryType.wkbPoint
                Return StringDecoder.Decode(324)
            Case wkbGeometryType.wkbMultiPoint
                Return StringDecoder.Decode(335)
            Case wkbGeometryType.wkbLineString, wkbGeometryType.wkbMultiLineString
                Return StringDecoder.Decode(773)
            Case wkbGeometryType.wkbPolygon, wkbGeometryType.wkbMultiPolygon
                Return StringDecoder.Decode(790)
            Case Else
                Return String.Empty
        End Select
    End Function

    Friend Function GetGeometryType(ByVal ds As DatasetHandle) As String
        Select Case BaseType(ds)
            Case wkbGeometryType.wkbPoint : Return "Point"
            Case wkbGeometryType.wkbLineString : Return "LineString"
            Case wkbGeometryType.wkbPolygon : Return "Polygon"
            Case wkbGeometryType.wkbMultiPoint : Return "MultiPoint"
            Case wkbGeometryType.wkbMultiLineString : Return "MultiLineString"
            Case wkbGeometryType.wkbMultiPolygon : Return "MultiPolygon"
            Case wkbGeometryType.wkbNone : Return "None"
            Case Else : Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Route tools' names: "point", "etg_eline" (lines) or "polygon"; "" otherwise.
    ''' </summary>
    Friend Function GetDatasetTypeString(ByVal ds As DatasetHandle) As String
        Select Case BaseType(ds)
            Case wkbGeometryType.wkbPoint, wkbGeometryType.wkbMultiPoint : Return "point"
            Case wkbGeometryType.wkbLineString, wkbGeometryType.wkbMultiLineString : Return "etg_eline"
            Case wkbGeometryType.wkbPolygon, wkbGeometryType.wkbMultiPolygon : Return "polygon"
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' "table" (no geometry), "point", "line", "curve" (circular/compound strings and multicurves)
    ''' or "polygon".
    ''' </summary>
    Friend Function sDatasetType(ByVal ds As DatasetHandle) As String
        Select Case BaseType(ds)
            Case wkbGeometryType.wkbNone : Return "table"
            Case wkbGeometryType.wkbPoint, wkbGeometryType.wkbMultiPoint : Return "point"
            Case wkbGeometryType.wkbLineString, wkbGeometryType.wkbMultiLineString : Return "line"
            Case wkbGeometryType.wkbCircularString, wkbGeometryType.wkbCompoundCurve, wkbGeometryType.wkbMultiCurve : Return "curve"
            Case wkbGeometryType.wkbPolygon, wkbGeometryType.wkbMultiPolygon : Return "polygon"
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' "VECTOR" for a handle that holds an OGR layer.
    ''' </summary>
    Friend Function OGRGetDatasetType(ByVal ds As DatasetHandle) As String
        Return If(ds.ActiveLayer Is Nothing, String.Empty, "VECTOR")
    End Function

    ''' <summary>
    ''' Folder holding the dataset (for a layer in a container, the container's folder).
    ''' </summary>
    Friend Function CGetParentPath(ByVal ds As DatasetHandle) As String
        Return IO.Path.GetDirectoryName(ds.FilePath)
    End Function

End Module

''' <summary>
''' Dataset kinds of the polygon-building tools, as GetDatasetType answers them; the labels are
''' the reference region polygons BuildPolygonsWizard offers.
''' </summary>
Friend NotInheritable Class RtnDatasetType
    Friend Shared ReadOnly Dataset_Type_PolygonSet As String = StringDecoder.Decode(790)
    Friend Shared ReadOnly Dataset_Type_ArcSet As String = StringDecoder.Decode(773)
    Friend Shared ReadOnly Dataset_Type_PolygonLabel As String = StringDecoder.Decode(790)
    Friend Shared ReadOnly Dataset_Type_Unknown As String = String.Empty
End Class

''' <summary>
''' The network tools' point inputs (stops, barriers, origins, destinations), as GetDatasetType
''' answers them.
''' </summary>
Friend NotInheritable Class enumDEDtype
    Friend Shared ReadOnly DET_FeatureDataset As String = StringDecoder.Decode(324)
End Class

End Namespace
