''' <summary>
''' The ArcGIS Server REST, WFS, OSM, GeoJSON, GENERATE and KML wizards in the program:
''' their rows, a REST and a WFS connection saved through the connection dialog and listed from the
''' local stand-in service (stubs/GisServer, started here), their checks, and Finish ending in the
''' licence refusal. Layers: those of ProximityWizardsTests, also served by the stand-in.
''' </summary>
Public Class ServiceAndFormatImportWizardsTests

    ''' <summary>The stand-in service on 127.0.0.1, serving the layers wells, roads and parcels.</summary>
    Private Shared Function Serve() As Global.GisServer.GisServer
        ' Each server gets its own folder holding a copy of the shared GeoPackage. Overwrite is
        ' True, so a folder left by an earlier run does not fail the copy.
        Dim folder As String = IO.Path.Combine(Dir, "served15")
        IO.Directory.CreateDirectory(folder)
        IO.File.Copy(ProximityWizardsTests.Gpkg, IO.Path.Combine(folder, "w15.gpkg"), True)
        Return New Global.GisServer.GisServer(folder)
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"BulkImportFromArcGISServer", "ExportGeoJsonWizard", "GenerateWizard", "ImportFromArcGISServer", "ImportFromGoogleWizard", "ImportFromWFSServer", "ImportGeoJsonWizard", "ImportOSMWizard", "UngenerateWizard"},
                     OpenRows(Function(m) m.bndInout, {"Bulk Import From Arc GIS Server", "Export Geo Json", "Generate", "Import From Arc GIS Server", "Import From Google", "Import From WFS Server", "Import Geo Json", "Import OSM", "Ungenerate"}))
    End Sub

    <Fact>
    Public Sub RestConnectionSavedByTheDialogListsTheServicesLayersInBothRestWizards()
        Dim name As String = "REST W15 " & Guid.NewGuid().ToString("N")
        ' Using stops the server when the test ends, even after a failed assertion.
        Using server = Serve()
            Try
                Using w As New ImportFromArcGISServer()
                    w.Show()
                    ' The connection dialog is driven by the helper with a unique name, so entries
                    ' from other runs cannot collide with it.
                    Assert.Equal("3", OverlayAndDatabaseWizardsTests.AddConnection(w.cmdAddConnection, name, server.RestUrl))
                    w.cmbConnections.SelectedItem = name
                    ' Selecting a saved connection shows its URL as the endpoint.
                    Assert.Equal(server.RestUrl, w.labEndPoint.Text)
                    w.cmdConnect.PerformClick()
                    ' The layers are listed in the order the server serves them.
                    Assert.Equal({"wells", "roads", "parcels"}, w.cmbLay.Items.Cast(Of String)())
                    w.cmbLay.SelectedItem = "roads"
                    ' Selecting roads fills its geometry type and X extent from the service, 0 to
                    ' 10.
                    Assert.Equal({"esriGeometryPolyline", "0", "10"}, {w.labGeometry.Text, w.labMinX.Text, w.labMaxX.Text})
                    Assert.Equal({"OBJECTID", "name", "code"}, w.lstFields.Items.Cast(Of String)())
                    ' With layer and fields filled, only the output path is left missing.
                    Assert.Equal("Select an Output File...", w.labMessage.Text)
                    w.txtResult.Text = IO.Path.Combine(Dir, "rest15.shp")
                    Assert.Equal("Error execute...", Finish(w.cmdFinish))
                End Using
                ' Both wizards keep their connections in the one ArcGIS Server store.
                Using w As New BulkImportFromArcGISServer()
                    w.Show()
                    w.cmbConnections.SelectedItem = name
                    w.cmdConnect.PerformClick()
                    Assert.Equal({"wells", "roads", "parcels"}, w.listLay.Items.Cast(Of String)())
                    w.listLay.SelectedItem = "parcels"
                    w.txtResult.Text = Dir
                    ' StartsWith is used because only the beginning of the bulk wizard's returned
                    ' text is fixed.
                    Assert.StartsWith("45502", Finish(w.cmdFinish))
                End Using
            Finally
                ' The connection is removed in Finally, so a failed assertion does not leave the
                ' uniquely named entry in the store.
                App.ConnectionStore.DeleteConnection(App.StringTable.Lookup(9551), name)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WfsConnectionSavedByTheDialogListsTheServicesFeatureTypes()
        Dim name As String = "WFS W15 " & Guid.NewGuid().ToString("N")
        Using server = Serve()
            Try
                Using w As New ImportFromWFSServer()
                    w.Show()
                    Assert.Equal("3", OverlayAndDatabaseWizardsTests.AddConnection(w.cmdAddConnection, name, server.WfsUrl))
                    w.cmbConnections.SelectedItem = name
                    Assert.Equal(server.WfsUrl, w.labEndPoint.Text)
                    w.cmdConnect.PerformClick()
                    Assert.Equal({"wells", "roads", "parcels"}, w.listLay.Items.Cast(Of String)())
                    w.listLay.SelectedItem = "roads"
                    ' Picking a feature type leaves the wizard asking for the remaining input.
                    Assert.Equal("str00476", w.labMessage.Text)
                    w.txtResult.Text = Dir
                    Assert.Equal("str00147", Finish(w.cmdFinish))
                End Using
            Finally
                ' The WFS store is cleaned up through its own registry path, apart from the REST
                ' store.
                App.ConnectionStore.DeleteConnection(Global.WelmeRio.My.Resources.WFSServerRegPath, name)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FileConvertersCheckTheirInputAndFinishReachesTheEngine()
        ' The GeoPackage is the input for the three import wizards. The two export-style wizards
        ' below take the roads layer instead.
        Dim file As String = ProximityWizardsTests.Gpkg
        Using w As New ImportGeoJsonWizard()
            Convert(w, w.cmbLay, w.txtResult, w.labMessage, w.cmdFinish, file, "msgUnknowLayer", "rezProblem")
        End Using
        Using w As New ImportOSMWizard()
            Convert(w, w.cmbLay, w.txtResult, w.labMessage, w.cmdFinish, file, "64026", "45502")
        End Using
        Using w As New ImportFromGoogleWizard()
            Convert(w, w.cmbLay, w.txtResult, w.labMessage, w.cmdFinish, file, "45737", "45502")
        End Using
        Using w As New ExportGeoJsonWizard()
            Convert(w, w.cmbLay, w.txtResult, w.labMessage, w.cmdFinish, ProximityWizardsTests.Roads, "Invalid Holes layer structure or Holes layer does not exist", "Error creating GeoJSON file")
        End Using
        Using w As New UngenerateWizard()
            Convert(w, w.cmbLay, w.txtResult, w.labMessage, w.cmdFinish, ProximityWizardsTests.Roads, "Select valid Keyword", "Ungeneration failed")
        End Using
        Using w As New GenerateWizard()
            w.Show()
            w.cmbLay.Text = file
            w.txtResult.Text = IO.Path.Combine(Dir, "generated15.shp")
            ' Input and output alone are not enough: the type must be chosen.
            Assert.Equal("Укажите тип GeoClass-слоев", w.labMessage.Text)
            w.cmbType.SelectedItem = "Polyline"
            ' Choosing Polyline shows the close option, which only applies to that type.
            Assert.True(w.chkClose.Visible)
            Assert.Equal("При домоделировании в операциях возникли ошибки.", Finish(w.cmdFinish))
        End Using
    End Sub

    ''' <summary>A missing input is named; an input and an output offer Finish, which ends in the refusal.</summary>
    Private Shared Sub Convert(ByVal w As Form, ByVal cmbLay As ComboBox, ByVal txtResult As TextBox, ByVal labMessage As Label, ByVal cmdFinish As Button,
                               ByVal input As String, ByVal missing As String, ByVal refusal As String)
        w.Show()
        ' A path to a file that does not exist must give the wizard's own missing-input message.
        cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
        Assert.Equal(missing, labMessage.Text)
        cmbLay.Text = input
        txtResult.Text = IO.Path.Combine(Dir, "converted15.txt")
        Assert.True(cmdFinish.Enabled)
        ' A non-empty ResultPath set before Finish shows that a refused run clears it.
        App.ResultStore.ResultPath = "earlier"
        Assert.Equal(refusal, Finish(cmdFinish))
        ' After the refusal ResultPath is empty, so no earlier result is left for later use.
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub UngenerateFinishRunsWithAnEmptiedPrecision()
        Using w As New UngenerateWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "ungen15.txt")
            ' An emptied precision box still leaves Finish enabled, and the run still reaches the
            ' engine.
            w.txtPrec.Text = ""
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Ungeneration failed", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub ServiceWizardsDropTheEarlierListingWhenTheServiceStopsAnswering()
        Dim rest As String = "REST W15c " & Guid.NewGuid().ToString("N")
        Dim wfs As String = "WFS W15c " & Guid.NewGuid().ToString("N")
        Try
            Using w As New ImportFromArcGISServer(), v As New ImportFromWFSServer()
                ' The server is not in a Using block because it is stopped partway through, while
                ' both wizards still hold listings from it.
                Dim server = Serve()
                w.Show()
                OverlayAndDatabaseWizardsTests.AddConnection(w.cmdAddConnection, rest, server.RestUrl)
                w.cmbConnections.SelectedItem = rest
                w.cmdConnect.PerformClick()
                w.cmbLay.SelectedItem = "roads"
                v.Show()
                OverlayAndDatabaseWizardsTests.AddConnection(v.cmdAddConnection, wfs, server.WfsUrl)
                v.cmbConnections.SelectedItem = wfs
                v.cmdConnect.PerformClick()
                v.listLay.SelectedItem = "roads"
                ' After Dispose the server no longer answers, so the next Connect on each wizard
                ' fails.
                server.Dispose()
                w.cmdConnect.PerformClick()
                ' A failed reconnect empties the layer list instead of keeping the earlier one.
                Assert.Empty(w.cmbLay.Items)
                ' After the failure, adding a connection is still possible.
                Assert.True(w.cmdAddConnection.Enabled)
                v.cmdConnect.PerformClick()
                Assert.Empty(v.listLay.Items)
                Assert.True(v.cmdAddConnection.Enabled)
            End Using
        Finally
            ' Both uniquely named connections are removed whichever assertion fails.
            App.ConnectionStore.DeleteConnection(App.StringTable.Lookup(9551), rest)
            App.ConnectionStore.DeleteConnection(Global.WelmeRio.My.Resources.WFSServerRegPath, wfs)
        End Try
    End Sub
End Class
