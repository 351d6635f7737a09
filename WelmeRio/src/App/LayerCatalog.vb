Imports OSGeo

Namespace Global.App
    ''' <summary>
    ''' The layers a server offers, as the import and export wizards and their connection dialog list
    ''' them: a PostGIS or Oracle database through OGR's PostgreSQL and OCI drivers (OGR's layer
    ''' names, the ones the engine's workers take: a table of the public schema by its name, others as
    ''' schema.table), an ArcGIS Server REST service through its JSON, a WFS through OGR's WFS driver.
    ''' Nothing when the server cannot be reached.
    ''' </summary>
    Friend Module LayerCatalog

        ''' <summary>
        ''' The layers of a PostGIS database, numbered from 0 in OGR's order. An empty value (the
        ''' port, say) is left out of the connection, so libpq's default applies (port 5432).
        ''' </summary>
        Friend Function GetPostGISLayers(ByVal server As String, ByVal database As String, ByVal port As String, ByVal user As String, ByVal password As String) As Dictionary(Of Integer, String)
            Dim conn As New Text.StringBuilder("PG:")
            Dim pairs As String() = {"host", server, "port", port, "dbname", database, "user", user, "password", password}
            For i As Integer = 0 To pairs.Length - 1 Step 2
                If Not String.IsNullOrEmpty(pairs(i + 1)) Then
                    conn.Append(" " & pairs(i) & "='" & pairs(i + 1).Replace("\", "\\").Replace("'", "\'") & "'")
                End If
            Next
            Return OgrLayers(conn.ToString())
        End Function

        ''' <summary>The layers of an Oracle Spatial database (endPoint: OCI's database name).</summary>
        Friend Function GetOraLayers(ByVal endPoint As String, ByVal user As String, ByVal password As String) As Dictionary(Of Integer, String)
            Return OgrLayers("OCI:" & user & "/" & password & "@" & endPoint)
        End Function

        Private Function OgrLayers(ByVal source As String) As Dictionary(Of Integer, String)
            OGR.Ogr.RegisterAll()
            Using ds As OGR.DataSource = OGR.Ogr.Open(source, 0)
                If ds Is Nothing Then Return Nothing
                Dim layers As New Dictionary(Of Integer, String)
                For i As Integer = 0 To ds.GetLayerCount() - 1
                    layers.Add(i, ds.GetLayerByIndex(i).GetName())
                Next
                Return layers
            End Using
        End Function

        ''' <summary>
        ''' The layers and tables of an ArcGIS Server map or feature service (url: ".../MapServer"),
        ''' id -> name, from url?f=json. When info is given, it receives the service's description
        ''' (FilePrefix), copyright (FileSuffix) and full extent (Format; zeros when the service
        ''' gives none).
        ''' </summary>
        Friend Function getAllLayersAndTables(ByVal url As String, ByVal user As String, ByVal password As String, ByVal info As ExportSettings) As Dictionary(Of String, String)
            Dim service As Dictionary(Of String, Object) = RestJson(url, user, password)
            If service Is Nothing Then Return Nothing
            Dim layers As New Dictionary(Of String, String)
            For Each list As String In {"layers", "tables"}
                If Not service.ContainsKey(list) OrElse TypeOf service(list) IsNot Object() Then Continue For
                For Each item As Dictionary(Of String, Object) In DirectCast(service(list), Object())
                    layers(Convert.ToString(item("id"), Globalization.CultureInfo.InvariantCulture)) = CStr(item("name"))
                Next
            Next
            If info IsNot Nothing Then
                info.FilePrefix = JsonText(service, "serviceDescription")
                info.FileSuffix = JsonText(service, "copyrightText")
                info.Format = JsonExtent(service, "fullExtent")
            End If
            Return layers
        End Function

        ''' <summary>
        ''' A layer of an ArcGIS Server service (url?f=json of url/id): its description (FilePrefix),
        ''' copyright (FileSuffix), geometry type (Extension), Z and M flags (Overwrite, Compress),
        ''' extent (Format) and fields, name -> alias (ColumnAliases). Nothing when it cannot be read.
        ''' </summary>
        Friend Function getInfoLayer(ByVal url As String, ByVal id As Integer, ByVal user As String, ByVal password As String) As ExportSettings
            Dim layer As Dictionary(Of String, Object) = RestJson(url.Trim().TrimEnd("/"c) & "/" & id.ToString(Globalization.CultureInfo.InvariantCulture), user, password)
            If layer Is Nothing Then Return Nothing
            Dim info As New ExportSettings()
            info.FilePrefix = JsonText(layer, "description")
            info.FileSuffix = JsonText(layer, "copyrightText")
            info.Extension = JsonText(layer, "geometryType")
            info.Overwrite = JsonText(layer, "hasZ") = "True"
            info.Compress = JsonText(layer, "hasM") = "True"
            info.Format = JsonExtent(layer, "extent")
            info.ColumnAliases = New Dictionary(Of String, String)
            If layer.ContainsKey("fields") AndAlso TypeOf layer("fields") Is Object() Then
                For Each field As Dictionary(Of String, Object) In DirectCast(layer("fields"), Object())
                    info.ColumnAliases(CStr(field("name"))) = JsonText(field, "alias")
                Next
            End If
            Return info
        End Function

        ''' <summary>
        ''' The feature types of a WFS (url: its address, with or without "WFS:"), numbered from 0, as
        ''' OGR's WFS driver names them from the capabilities (the names the engine's import takes).
        ''' A user name goes to the server as HTTP basic credentials.
        ''' </summary>
        Friend Function ReturnServerLayersWithAttributes(ByVal url As String, ByVal user As String, ByVal password As String) As Dictionary(Of Integer, String)
            Dim source As String = url.Trim()
            If Not source.StartsWith("WFS:", StringComparison.OrdinalIgnoreCase) Then source = "WFS:" & source
            OSGeo.GDAL.Gdal.SetConfigOption("GDAL_HTTP_USERPWD", If(String.IsNullOrEmpty(user), Nothing, user & ":" & password))
            Try
                Return OgrLayers(source)
            Finally
                OSGeo.GDAL.Gdal.SetConfigOption("GDAL_HTTP_USERPWD", Nothing)
            End Try
        End Function

        ''' <summary>The answer of a REST resource (?f=json) as a dictionary; Nothing when it fails.</summary>
        Private Function RestJson(ByVal url As String, ByVal user As String, ByVal password As String) As Dictionary(Of String, Object)
            Try
                Using client As New Net.WebClient()
                    client.Encoding = Text.Encoding.UTF8
                    If Not String.IsNullOrEmpty(user) Then client.Credentials = New Net.NetworkCredential(user, password)
                    Dim json As String = client.DownloadString(url.Trim().TrimEnd("/"c) & "?f=json")
                    Return TryCast(New Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(json), Dictionary(Of String, Object))
                End Using
            Catch ex As Net.WebException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            End Try
        End Function

        Private Function JsonText(ByVal json As Dictionary(Of String, Object), ByVal key As String) As String
            If Not json.ContainsKey(key) OrElse json(key) Is Nothing Then Return ""
            Return Convert.ToString(json(key), Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Function JsonExtent(ByVal json As Dictionary(Of String, Object), ByVal key As String) As Extent
            Dim e As Dictionary(Of String, Object) = If(json.ContainsKey(key), TryCast(json(key), Dictionary(Of String, Object)), Nothing)
            If e Is Nothing Then Return New Extent()
            Return New Extent(CDbl(e("xmin")), CDbl(e("ymin")), CDbl(e("xmax")), CDbl(e("ymax")), "")
        End Function
    End Module
End Namespace
