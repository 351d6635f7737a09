Option Strict On

Imports OSGeo.OGR
Imports OSGeo.OSR

' Workers of XmlCache that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module XmlCache

    ''' <summary>
    ''' The KML options ExportToGoogle hands to WriteKml. Each option sits in the field the entry assigns
    ''' it to, whatever the field's name says (see CYVOVOOutRun.ExportToGoogle).
    ''' </summary>
    Public Class LayerInfo
        ''' <summary>KML description.</summary>
        Public _layerName As String
        ''' <summary>File name of the input without extension.</summary>
        Public _layerPath As String
        ''' <summary>Shape type of the input (DatasetKind.GetShapeType).</summary>
        Public _layerFormat As String
        ''' <summary>The input dataset.</summary>
        Public _layerType As DatasetHandle
        ''' <summary>Label field.</summary>
        Public _geometryType As String
        ''' <summary>Transparency.</summary>
        Public _dimension As Integer
        ''' <summary>Z source.</summary>
        Public _extent As String
        ''' <summary>Fixed Z value or Z field, by the Z source.</summary>
        Public _encoding As String
        ''' <summary>Z units.</summary>
        Public _sourceName As String
        ''' <summary>Z type (altitude mode).</summary>
        Public _targetName As String
        ''' <summary>Extrude.</summary>
        Public _isEditable As Boolean
        ''' <summary>Show labels.</summary>
        Public _isIndexed As Boolean
        ''' <summary>Info symbol.</summary>
        Public _comment As String
        ''' <summary>Info symbol size.</summary>
        Public _tolerance As Double
        ''' <summary>Style entries.</summary>
        Public _attributes As Dictionary(Of String, String)
    End Class

    ''' <summary>
    ''' Writes the dataset as KML 2.2 in WGS 84 longitude/latitude (reprojected when the layer has
    ''' another spatial reference), coordinates rounded to iPrec decimals. The document carries the
    ''' file stem and description; the style named by the style entry Decode(38316) is written when
    ''' lInfo._attributes holds it ("fill(19477)line(19477)width" as KML colours; for point layers the
    ''' width is the icon scale, the icon is the info symbol). One placemark per feature with a
    ''' geometry: the label field's value as its name when labels are on, every set field as
    ''' ExtendedData. Altitude: the fixed value (Z source 9739) or the Z field (Z source 38768) for
    ''' every vertex, else the geometry's own Z; in feet (Z units "Feet" or 69521) it is turned into
    ''' metres. A placemark with altitude gets altitudeMode absolute, or relativeToGround for the Z
    ''' type "relativeToGround" or 69547, and extrude when set; without it KML clamps to the ground.
    ''' </summary>
    Public Function WriteKml(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                             ByVal lInfo As XmlCache.LayerInfo, ByVal iPrec As Integer) As Boolean
        Dim lyr As Layer = dsIn.ActiveLayer
        Dim ct As CoordinateTransformation = Nothing
        Dim oSrs As SpatialReference = lyr.GetSpatialRef()
        If oSrs IsNot Nothing Then
            Dim oWgs As New SpatialReference("")
            oWgs.ImportFromEPSG(4326)
            If oSrs.IsSame(oWgs) = 0 Then ct = New CoordinateTransformation(oSrs, oWgs)
        End If
        Dim sStyleId As String = Nothing, style As String() = Nothing
        If lInfo._attributes IsNot Nothing AndAlso lInfo._attributes.TryGetValue(StringDecoder.Decode(38316), sStyleId) Then
            Dim sStyle As String = Nothing
            If lInfo._attributes.TryGetValue(sStyleId, sStyle) Then style = sStyle.Split(New String() {StringDecoder.Decode(19477)}, StringSplitOptions.None)
        End If
        If style Is Nothing OrElse style.Length < 3 Then sStyleId = Nothing
        Dim dFixed As Double? = Nothing
        Dim iZField As Integer = -1
        If lInfo._extent = StringDecoder.Decode(9739) Then
            Dim d As Double
            ' The entry writes the value with the current culture.
            If Double.TryParse(lInfo._encoding, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, d) Then dFixed = d
        ElseIf lInfo._extent = StringDecoder.Decode(38768) AndAlso Not String.IsNullOrEmpty(lInfo._encoding) Then
            iZField = lyr.FindFieldIndex(lInfo._encoding, 0)
        End If
        Dim dUnit As Double = If(String.Equals(lInfo._sourceName, "Feet", StringComparison.OrdinalIgnoreCase) OrElse lInfo._sourceName = StringDecoder.Decode(69521), 0.3048, 1.0)
        Dim sMode As String = If(String.Equals(lInfo._targetName, "relativeToGround", StringComparison.OrdinalIgnoreCase) OrElse lInfo._targetName = StringDecoder.Decode(69547), "relativeToGround", "absolute")
        Dim iLabel As Integer = If(lInfo._isIndexed AndAlso Not String.IsNullOrEmpty(lInfo._geometryType), lyr.FindFieldIndex(lInfo._geometryType, 0), -1)
        Dim iDigits As Integer = Math.Max(0, Math.Min(15, iPrec))
        Dim oDefn As FeatureDefn = lyr.GetLayerDefn()

        Dim settings As New Xml.XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)}
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(sOutFName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar), settings)
            w.WriteStartDocument()
            w.WriteStartElement("kml", "http://www.opengis.net/kml/2.2")
            w.WriteStartElement("Document")
            w.WriteElementString("name", lInfo._layerPath)
            w.WriteElementString("description", lInfo._layerName)
            If sStyleId IsNot Nothing Then
                w.WriteStartElement("Style")
                w.WriteAttributeString("id", sStyleId)
                If lInfo._layerFormat = StringDecoder.Decode(324) OrElse lInfo._layerFormat = StringDecoder.Decode(335) Then
                    w.WriteStartElement("IconStyle")
                    w.WriteElementString("scale", KmlNumber(style(2)))
                    If Not String.IsNullOrEmpty(lInfo._comment) Then
                        w.WriteStartElement("Icon")
                        w.WriteElementString("href", lInfo._comment)
                        w.WriteEndElement()
                    End If
                    w.WriteEndElement()
                End If
                w.WriteStartElement("LineStyle")
                w.WriteElementString("color", style(1))
                w.WriteElementString("width", KmlNumber(style(2)))
                w.WriteEndElement()
                w.WriteStartElement("PolyStyle")
                w.WriteElementString("color", style(0))
                w.WriteEndElement()
                w.WriteEndElement()
            End If
            lyr.ResetReading()
            Dim f As Feature = lyr.GetNextFeature()
            While f IsNot Nothing
                Dim g As Geometry = If(f.GetGeometryRef() Is Nothing, Nothing, f.GetGeometryRef().Clone())
                If g IsNot Nothing AndAlso Not g.IsEmpty() Then
                    If ct IsNot Nothing Then g.Transform(ct)
                    Dim z As Double? = dFixed
                    If iZField >= 0 AndAlso f.IsFieldSetAndNotNull(iZField) Then z = f.GetFieldAsDouble(iZField)
                    w.WriteStartElement("Placemark")
                    If iLabel >= 0 Then w.WriteElementString("name", f.GetFieldAsString(iLabel))
                    If sStyleId IsNot Nothing Then w.WriteElementString("styleUrl", "#" & sStyleId)
                    w.WriteStartElement("ExtendedData")
                    For i As Integer = 0 To oDefn.GetFieldCount() - 1
                        If Not f.IsFieldSetAndNotNull(i) Then Continue For
                        w.WriteStartElement("Data")
                        w.WriteAttributeString("name", oDefn.GetFieldDefn(i).GetName())
                        w.WriteElementString("value", f.GetFieldAsString(i))
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                    WriteKmlGeometry(w, g, z, dUnit, If(z.HasValue OrElse g.Is3D() <> 0, sMode, Nothing), lInfo._isEditable, iDigits)
                    w.WriteEndElement()
                End If
                f.Dispose()
                f = lyr.GetNextFeature()
            End While
            w.WriteEndElement()
            w.WriteEndElement()
            w.WriteEndDocument()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' A number the entry wrote with the current culture, in KML's invariant form (1 when unreadable).
    ''' </summary>
    Private Function KmlNumber(ByVal sValue As String) As String
        Dim d As Double
        If Not Double.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, d) Then d = 1
        Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Writes g as KML Point, LineString, Polygon or MultiGeometry (curves as their linear
    ''' approximation). sMode Nothing leaves altitude mode and extrusion out.
    ''' </summary>
    Private Sub WriteKmlGeometry(ByVal w As Xml.XmlWriter, ByVal g As Geometry, ByVal z As Double?, ByVal dUnit As Double,
                                 ByVal sMode As String, ByVal bExtrude As Boolean, ByVal iDigits As Integer)
        Dim eFlat As wkbGeometryType = Ogr.GT_Flatten(g.GetGeometryType())
        Select Case eFlat
            Case wkbGeometryType.wkbPoint, wkbGeometryType.wkbLineString, wkbGeometryType.wkbPolygon
                w.WriteStartElement(If(eFlat = wkbGeometryType.wkbPoint, "Point", If(eFlat = wkbGeometryType.wkbLineString, "LineString", "Polygon")))
                If sMode IsNot Nothing Then
                    If bExtrude Then w.WriteElementString("extrude", "1")
                    w.WriteElementString("altitudeMode", sMode)
                End If
                If eFlat = wkbGeometryType.wkbPolygon Then
                    For i As Integer = 0 To g.GetGeometryCount() - 1
                        w.WriteStartElement(If(i = 0, "outerBoundaryIs", "innerBoundaryIs"))
                        w.WriteStartElement("LinearRing")
                        w.WriteElementString("coordinates", KmlCoordinates(g.GetGeometryRef(i), z, dUnit, iDigits))
                        w.WriteEndElement()
                        w.WriteEndElement()
                    Next
                Else
                    w.WriteElementString("coordinates", KmlCoordinates(g, z, dUnit, iDigits))
                End If
                w.WriteEndElement()
            Case wkbGeometryType.wkbMultiPoint, wkbGeometryType.wkbMultiLineString, wkbGeometryType.wkbMultiPolygon, wkbGeometryType.wkbGeometryCollection
                w.WriteStartElement("MultiGeometry")
                For i As Integer = 0 To g.GetGeometryCount() - 1
                    WriteKmlGeometry(w, g.GetGeometryRef(i), z, dUnit, sMode, bExtrude, iDigits)
                Next
                w.WriteEndElement()
            Case wkbGeometryType.wkbCircularString To wkbGeometryType.wkbMultiSurface
                ' Circular and compound curves, curve polygons, multicurves and multisurfaces.
                WriteKmlGeometry(w, g.GetLinearGeometry(SettingsAccess.Settings.curvesDensificationTolerance), z, dUnit, sMode, bExtrude, iDigits)
        End Select
    End Sub

    ''' <summary>
    ''' "x,y[,z] x,y[,z] ..." with iDigits decimals; z is the given altitude, else the point's Z when
    ''' g is 3D, times dUnit.
    ''' </summary>
    Private Function KmlCoordinates(ByVal g As Geometry, ByVal z As Double?, ByVal dUnit As Double, ByVal iDigits As Integer) As String
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim parts As New List(Of String)
        For i As Integer = 0 To g.GetPointCount() - 1
            Dim s As String = Math.Round(g.GetX(i), iDigits).ToString("R", inv) & "," & Math.Round(g.GetY(i), iDigits).ToString("R", inv)
            If z.HasValue Then
                s &= "," & (z.Value * dUnit).ToString("R", inv)
            ElseIf g.Is3D() <> 0 Then
                s &= "," & (g.GetZ(i) * dUnit).ToString("R", inv)
            End If
            parts.Add(s)
        Next
        Return String.Join(" ", parts)
    End Function

End Module
End Namespace
