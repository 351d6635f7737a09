Option Strict On

Imports OSGeo.OGR

' Workers of PostGisTransfer that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module PostGisTransfer

    ''' <summary>
    ''' Downloads one layer of an ArcGIS Server map or feature service into sOutFName. sURL is the
    ''' service (".../rest/services/Name/MapServer"); sInLayerName the name of a layer or table of its
    ''' list. The layer's query answers ESRI JSON, which OGR's ESRIJSON driver reads (paging through
    ''' the server's record limit): the features matching sWhere (all when empty) and intersecting
    ''' pEnvelope (anywhere when Nothing), with all fields; with bReturnGeometry (the entry passes True)
    ''' their geometries. A user name is sent as HTTP basic credentials. False when the layer is not
    ''' in the service or nothing could be written.
    ''' </summary>
    Public Function ImportRestLayer(ByVal sURL As String, ByVal sInLayerName As String, ByVal sOutFName As String,
                                    ByVal sWhere As String, ByVal pEnvelope As Envelope, ByVal sUserName As String,
                                    ByVal sPassword As String, ByVal bReturnGeometry As Boolean) As Boolean
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        SetWebCredentials(sUserName, sPassword)
        Try
            Dim sService As String = sURL.Trim().TrimEnd("/"c)
            Dim sId As String = RestLayerId(sService, sInLayerName, sUserName, sPassword)
            If sId Is Nothing Then
                GeneralConstants.WriteToLogFile("No layer " & sInLayerName & " in " & sService, "ImportRestLayer", False)
                Return False
            End If
            Dim sQuery As String = sService & "/" & sId & "/query?f=json&outFields=*&returnGeometry=" & If(bReturnGeometry, "true", "false") &
                                   "&where=" & Uri.EscapeDataString(If(String.IsNullOrWhiteSpace(sWhere), "1=1", sWhere))
            If pEnvelope IsNot Nothing Then
                sQuery &= "&geometryType=esriGeometryEnvelope&spatialRel=esriSpatialRelIntersects&geometry=" &
                          String.Join(",", {pEnvelope.MinX, pEnvelope.MinY, pEnvelope.MaxX, pEnvelope.MaxY}.Select(Function(v) v.ToString("R", inv)))
            End If
            Dim ds As DataSource = Ogr.Open(sQuery, 0)
            If ds Is Nothing Then Return False
            Try
                Return FormatConverter.WriteLayersByGeometryKind(New List(Of Layer) From {ds.GetLayerByIndex(0)}, sOutFName, wkbGeometryType.wkbUnknown)
            Finally
                ds.Dispose()
            End Try
        Finally
            SetWebCredentials("", "")
        End Try
    End Function

    ''' <summary>
    ''' Downloads the listed layers of an ArcGIS Server service (by name, see ImportRestLayer) into
    ''' the workspace, each under its name (FormatConverter.WorkspaceOutputName). A layer whose output
    ''' exists is not overwritten. True when every layer was written.
    ''' </summary>
    Public Function ImportRestLayers(ByVal sURL As String, ByVal pListOfCatalogPaths As List(Of String),
                                     ByVal sOutWorkspaceName As String, ByVal sWhere As String,
                                     ByVal pEnvelope As Envelope, ByVal sUserName As String, ByVal sPassword As String) As Boolean
        If pListOfCatalogPaths.Count = 0 Then Return False
        Dim bOK As Boolean = True
        For Each sLayer As String In pListOfCatalogPaths
            Dim sOut As String = FormatConverter.WorkspaceOutputName(sOutWorkspaceName, sLayer)
            If DatasetHandle.OutputExists(sOut) OrElse Not ImportRestLayer(sURL, sLayer, sOut, sWhere, pEnvelope, sUserName, sPassword, True) Then
                GeneralConstants.WriteToLogFile("Layer " & sLayer & " not imported to " & sOut & NativeMethods.GetLastErrorMessage(), "ImportRestLayers", False)
                bOK = False
            End If
        Next
        Return bOK
    End Function

    ''' <summary>
    ''' Downloads the listed feature types of a WFS (sURL, its address without request parameters or
    ''' with "WFS:") into the workspace, each under its name without namespace prefix. OGR's WFS driver
    ''' asks the server for its capabilities, the types' schemas and their features (GML). A name may be
    ''' given with or without its prefix. A layer whose output exists is not overwritten. True when
    ''' every layer was written. A user name is sent as HTTP basic credentials.
    ''' </summary>
    Public Function ImportWfsLayers(ByVal sURL As String, ByVal pListOfNames As List(Of String),
                                    ByVal sOutWorkspaceName As String, ByVal sUserName As String,
                                    ByVal sPassword As String) As Boolean
        If pListOfNames.Count = 0 Then Return False
        SetWebCredentials(sUserName, sPassword)
        Try
            Dim sSource As String = sURL.Trim()
            If Not sSource.StartsWith("WFS:", StringComparison.OrdinalIgnoreCase) Then sSource = "WFS:" & sSource
            Dim ds As DataSource = Ogr.Open(sSource, 0)
            If ds Is Nothing Then Return False
            Try
                Dim bOK As Boolean = True
                For Each sName As String In pListOfNames
                    Dim sBare As String = sName.Substring(sName.IndexOf(":"c) + 1)
                    Dim pLayer As Layer = Nothing
                    For i As Integer = 0 To ds.GetLayerCount() - 1
                        Dim sLayer As String = ds.GetLayerByIndex(i).GetName()
                        If sLayer = sName OrElse sLayer.Substring(sLayer.IndexOf(":"c) + 1) = sBare Then pLayer = ds.GetLayerByIndex(i)
                    Next
                    Dim sOut As String = FormatConverter.WorkspaceOutputName(sOutWorkspaceName, sBare)
                    If pLayer Is Nothing OrElse DatasetHandle.OutputExists(sOut) OrElse
                       Not FormatConverter.WriteLayersByGeometryKind(New List(Of Layer) From {pLayer}, sOut, wkbGeometryType.wkbUnknown) Then
                        GeneralConstants.WriteToLogFile("Layer " & sName & " not imported to " & sOut & NativeMethods.GetLastErrorMessage(), "ImportWfsLayers", False)
                        bOK = False
                    End If
                Next
                Return bOK
            Finally
                ds.Dispose()
            End Try
        Finally
            SetWebCredentials("", "")
        End Try
    End Function

    ''' <summary>
    ''' The id of the layer or table named sLayer in the service's list (sService?f=json);
    ''' Nothing when it is not there.
    ''' </summary>
    Private Function RestLayerId(ByVal sService As String, ByVal sLayer As String, ByVal sUserName As String, ByVal sPassword As String) As String
        Dim sJson As String
        Using oClient As New Net.WebClient()
            oClient.Encoding = Text.Encoding.UTF8
            If Not String.IsNullOrEmpty(sUserName) Then oClient.Credentials = New Net.NetworkCredential(sUserName, sPassword)
            sJson = oClient.DownloadString(sService & "?f=json")
        End Using
        Dim oService As Dictionary(Of String, Object) = TryCast(New Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(sJson), Dictionary(Of String, Object))
        If oService Is Nothing Then Return Nothing
        For Each sList As String In {"layers", "tables"}
            Dim items As Object() = Nothing
            If oService.ContainsKey(sList) Then items = TryCast(oService(sList), Object())
            If items Is Nothing Then Continue For
            For Each oItem As Object In items
                Dim d As Dictionary(Of String, Object) = DirectCast(oItem, Dictionary(Of String, Object))
                If String.Equals(Convert.ToString(d("name")), sLayer.Trim(), StringComparison.OrdinalIgnoreCase) Then Return Convert.ToString(d("id"), Globalization.CultureInfo.InvariantCulture)
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' HTTP basic credentials for GDAL's requests (cleared with an empty user name).
    ''' </summary>
    Private Sub SetWebCredentials(ByVal sUserName As String, ByVal sPassword As String)
        OSGeo.GDAL.Gdal.SetConfigOption("GDAL_HTTP_USERPWD", If(String.IsNullOrEmpty(sUserName), Nothing, sUserName & ":" & sPassword))
    End Sub

End Module
End Namespace
