Imports OSGeo

''' <summary>
''' The overlay wizards (intersect, merge, erase, clip), the PostGIS and GeoPackage import
''' and export wizards and their connection dialog in the program: their rows, their checks, a PostGIS
''' connection saved through the dialog and listed from the TEST_PG server, and Finish ending in the
''' licence refusal. Layers: those of ProximityWizardsTests.
''' </summary>
Public Class OverlayAndDatabaseWizardsTests

    ''' <summary>A part of the TEST_PG connection ("host=... port=... dbname=... user=...").</summary>
    Private Shared Function Pg(ByVal key As String) As String
        ' The connection comes from the environment; with TEST_PG unset or empty, the test fails
        ' with that message.
        Dim conn As String = Environment.GetEnvironmentVariable("TEST_PG")
        Assert.False(String.IsNullOrEmpty(conn), "TEST_PG is not set")
        ' The text is split on spaces, then each part on '='. The first part whose key matches
        ' gives its value, so "host=h port=5432" with key "port" gives "5432". A missing key gives
        ' "".
        Dim kv = conn.Split(" "c).Select(Function(s) s.Split("="c)).FirstOrDefault(Function(a) a(0) = key)
        Return If(kv Is Nothing, "", kv(1))
    End Function

    ''' <summary>
    ''' Presses a wizard's Add Connection; in the dialog it opens, types the connection (name, end
    ''' point, and the database fields when given), searches its layers and saves it. Returns the
    ''' layer count the dialog showed.
    ''' </summary>
    Friend Shared Function AddConnection(ByVal addButton As Button, ByVal name As String, ByVal endPoint As String,
                                         Optional ByVal database As String = "", Optional ByVal port As String = "", Optional ByVal user As String = "") As String
        ' count stays Nothing if the dialog never becomes visible during the click.
        Dim count As String = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim d = Application.OpenForms.OfType(Of frmETAddConnection)().FirstOrDefault()
                                   ' Ticks that come before the dialog is shown do nothing.
                                   If d Is Nothing OrElse Not d.Visible Then Return
                                   ' The timer stops before the clicks so that later ticks, which
                                   ' the dialog's own message loop could deliver, do not fill the
                                   ' dialog a second time.
                                   t.Stop()
                                   d.txtConnectionName.Text = name
                                   d.txtEndPoint.Text = endPoint
                                   d.txtDatabase.Text = database
                                   d.txtPort.Text = port
                                   d.txtUser.Text = user
                                   ' Button1 runs the layer search. Its result is read from
                                   ' labNumberLayers before the connection is saved.
                                   d.Button1.PerformClick()
                                   count = d.labNumberLayers.Text
                                   d.cmdAddConnection.PerformClick()
                                   ' Closing the dialog ends its modal loop, so
                                   ' addButton.PerformClick can return.
                                   d.Close()
                               End Sub
            t.Start()
            addButton.PerformClick()
        End Using
        Return count
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"ClipWizard", "EraseWizard", "IntersectPolygonsWizard", "MergeLayersWizard"},
                     OpenRows(Function(m) m.bndGeoproc, {"Clip", "Erase", "Intersect Polygons", "Merge Layers"}))
        Assert.Equal({"DeletePostgreSQLPostGISLayers", "ExportToGeoPackageWizard", "ExportToPostgreSQLPostGIS", "ImportFromGeoPackageWizard", "ImportFromPostgreSQLPostGIS"},
                     OpenRows(Function(m) m.bndInout, {"Delete Postgre SQL Post GIS Layers", "Export To Geo Package", "Export To Postgre SQL Post GIS", "Import From Geo Package", "Import From Postgre SQL Post GIS"}))
    End Sub

    <Fact>
    Public Sub OverlaysAskForEachMissingLayerAndFinishReachesTheEngine()
        Using w As New IntersectPolygonsWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            ' The checks report one problem at a time. Each fix, from a missing file to the input
            ' layer, the result and the overlay layer, moves the message to another value.
            Assert.Equal("45737", w.labMessage.Text)
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "intersect14.shp")
            Assert.Equal("87134", w.labMessage.Text)
            w.cmbRefLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New EraseWizard()
            ' Erase and clip share Overlay; only the text their Finish ends in differs.
            Overlay(w, w.cmbLay, w.txtResult, w.cmbRefLay, w.cmdFinish, "45502")
        End Using
        Using w As New ClipWizard()
            Overlay(w, w.cmbLay, w.txtResult, w.cmbRefLay, w.cmdFinish, "The operation did not complete because of an unforeseen bug")
        End Using
    End Sub

    ''' <summary>Lines overlaid with polygons: Finish is offered and ends in the refusal, a failure.</summary>
    Private Shared Sub Overlay(ByVal w As Form, ByVal cmbLay As ComboBox, ByVal txtResult As TextBox, ByVal cmbRefLay As ComboBox, ByVal cmdFinish As Button, ByVal refusal As String)
        w.Show()
        cmbLay.Text = ProximityWizardsTests.Roads
        txtResult.Text = IO.Path.Combine(Dir, "overlay14.shp")
        cmbRefLay.Text = ProximityWizardsTests.Parcels
        ' Finish must be on before the stale path is planted, so the planted path cannot affect
        ' the checks.
        Assert.True(cmdFinish.Enabled)
        ' A stale result path is set just before Finish. Afterwards it must be empty, showing the
        ' failed run removed it.
        App.ResultStore.ResultPath = "earlier"
        Assert.Equal(refusal, Finish(cmdFinish))
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub MergeLayersTakesOnlyALayerOfTheInputsGeometry()
        Using w As New MergeLayersWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "merged14.shp")
            w.cmbRefLay.Text = ProximityWizardsTests.Roads
            ' A line layer as the second input differs from the polygon input, so Finish stays off
            ' with this message.
            Assert.Equal("errLayerTypeDiff", w.labMessage.Text)
            w.cmbRefLay.Text = ProximityWizardsTests.Parcels
            Assert.True(w.cmdFinish.Enabled)
            ' Merge layers ends in its completion message key rather than a refusal.
            Assert.Equal("messageOperComplete1", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub PostGISConnectionSavedByTheDialogListsTheServersTablesInTheWizards()
        Dim table As String = "w14parcels"
        ' A GUID in the name keeps this saved connection apart from any other left in the store.
        Dim name As String = "PostGIS W14 " & Guid.NewGuid().ToString("N")
        ' Drivers are registered before Open so that the PG: prefix can be resolved.
        OGR.Ogr.RegisterAll()
        ' The data source is opened for update, which the new layer needs. OVERWRITE=YES replaces
        ' a table of the same name left from an earlier run.
        Using ds As OGR.DataSource = OGR.Ogr.Open("PG:" & Environment.GetEnvironmentVariable("TEST_PG"), 1)
            ds.CreateLayer(table, Nothing, OGR.wkbGeometryType.wkbPolygon, {"OVERWRITE=YES"})
        End Using
        Try
            Using w As New DeletePostgreSQLPostGISLayers()
                w.Show()
                ' A count other than "0" means the dialog's search found layers on the server
                ' before it saved the connection.
                Assert.NotEqual("0", AddConnection(w.cmdAddConnection, name, Pg("host"), Pg("dbname"), Pg("port"), Pg("user")))
                ' The dialog joined server and database with the separator the wizards split it on.
                w.cmbConnections.SelectedItem = name
                Assert.Equal({Pg("host"), Pg("dbname")}, {w.labEndPoint.Text, w.labDatabase.Text})
                w.cmdConnect.PerformClick()
                Assert.Contains(table, w.listLay.Items.Cast(Of String)())
                w.listLay.SelectedItem = table
                Assert.True(w.cmdFinish.Enabled)
                ' Finish in the delete wizard ends in its error-log message.
                Assert.Equal("Errors exist. View Error Log.", Finish(w.cmdFinish))
            End Using
            ' The stale path is set before the import, so the next check can show the failed
            ' Finish emptied it.
            App.ResultStore.ResultPath = "earlier"
            Using w As New ImportFromPostgreSQLPostGIS()
                w.Show()
                w.cmbConnections.SelectedItem = name
                w.cmdConnect.PerformClick()
                w.listLay.SelectedItem = table
                ' With the table selected but no folder given, the message asks for the
                ' destination folder.
                Assert.Equal("Falta definir la carpeta de destino", w.labMessage.Text)
                w.txtResult.Text = Dir
                ' The engine's non-zero answer is the failure: the result path goes.
                Assert.Equal("Las capas seleccionadas ya han sido importadas", Finish(w.cmdFinish))
                Assert.Equal("", App.ResultStore.ResultPath)
            End Using
            Using w As New ExportToPostgreSQLPostGIS()
                ' This wizard is never shown, yet its connection list already holds the saved
                ' name.
                Assert.Contains(name, w.cmbConnections.Items.Cast(Of String)())
            End Using
            Using w As New DeletePostgreSQLPostGISLayers()
                w.Show()
                w.cmbConnections.SelectedItem = name
                ' Deleting through the wizard must remove the name from its list straight away.
                w.cmdDeleteConnection.PerformClick()
                Assert.DoesNotContain(name, w.cmbConnections.Items.Cast(Of String)())
            End Using
        Finally
            ' The connection is deleted again and the table dropped, so a failure above leaves
            ' neither behind.
            App.ConnectionStore.DeleteConnection(App.StringTable.Lookup(9978), name)
            Using ds As OGR.DataSource = OGR.Ogr.Open("PG:" & Environment.GetEnvironmentVariable("TEST_PG"), 1)
                ds.ExecuteSQL("DROP TABLE IF EXISTS " & table, Nothing, "")
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub GeoPackageImportListsTheFilesLayersAndExportReportsTheRefusalAsAFailure()
        Using w As New ImportFromGeoPackageWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.gpkg")
            ' A file that does not exist gives this message before any layers are listed.
            Assert.Equal("varFileDoesntExist", w.labMessage.Text)
            w.cmbLay.Text = ProximityWizardsTests.Gpkg
            ' The layers appear in the order the GeoPackage holds them.
            Assert.Equal({"wells", "roads", "parcels"}, w.cmbLayers.Items.Cast(Of String)())
            w.cmdAll.PerformClick()
            ' All adds every layer to the grid. Each row pairs the layer with its geometry column,
            ' geom.
            Assert.Equal({"wells geom", "roads geom", "parcels geom"},
                         w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value))
            w.txtResult.Text = Dir
            Assert.Equal("ImportWizardFinishError", Finish(w.cmdFinish))
        End Using
        ' The result path is planted between the two wizards, so the export's failure is what must
        ' empty it.
        App.ResultStore.ResultPath = "earlier"
        Using w As New ExportToGeoPackageWizard()
            w.Show()
            w.lst2.Items.Add(ProximityWizardsTests.Parcels)
            w.txtResult.Text = IO.Path.Combine(Dir, "export14.gpkg")
            w.lst2.SelectedIndex = 0
            Assert.True(w.cmdFinish.Enabled)
            ' The export's refusal comes back as a failure text.
            Assert.Equal("bad_save", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub PostGISWizardsDropTheEarlierListingAndKeepAddConnectionWhenConnectFails()
        Dim table As String = "w14cparcels"
        Dim name As String = "PostGIS W14c " & Guid.NewGuid().ToString("N")
        ' The store key is looked up once and used both to rewrite the entry and to delete it.
        Dim store As String = App.StringTable.Lookup(9978)
        OGR.Ogr.RegisterAll()
        Using ds As OGR.DataSource = OGR.Ogr.Open("PG:" & Environment.GetEnvironmentVariable("TEST_PG"), 1)
            ds.CreateLayer(table, Nothing, OGR.wkbGeometryType.wkbPolygon, {"OVERWRITE=YES"})
        End Using
        Try
            Using w As New ImportFromPostgreSQLPostGIS()
                w.Show()
                AddConnection(w.cmdAddConnection, name, Pg("host"), Pg("dbname"), Pg("port"), Pg("user"))
                w.cmbConnections.SelectedItem = name
                w.cmdConnect.PerformClick()
                w.listLay.SelectedItem = table
                w.txtResult.Text = Dir
                ' Finish is on before the connection is broken, so the later assertions show a
                ' failed Connect turning it off.
                Assert.True(w.cmdFinish.Enabled)
                ' The same connection on a port where no server answers.
                Dim user As String = "", password As String = "", port As String = ""
                ' The saved entry is written back with port "1", keeping the connection name.
                App.ConnectionStore.SetConnection(store, name, App.ConnectionStore.GetConnection(store, name, user, password, port), user, password, "1")
                w.cmdConnect.PerformClick()
                ' A failed Connect must drop the tables listed by the earlier Connect and turn
                ' Finish off. Add Connection stays available so a working connection can be
                ' entered.
                Assert.Empty(w.listLay.Items)
                Assert.False(w.cmdFinish.Enabled)
                Assert.True(w.cmdAddConnection.Enabled)
            End Using
            ' A saved value without the database part makes Connect fail.
            App.ConnectionStore.SetConnection(store, name, Pg("host"), Pg("user"), "", Pg("port"))
            Using w As New ExportToPostgreSQLPostGIS()
                w.Show()
                w.lst2.Items.Add(ProximityWizardsTests.Parcels)
                ' Each action is run through AnswerMessage, which must return a value for both
                ' selecting the broken connection and pressing Connect.
                Assert.NotNull(AnswerMessage(Sub() w.cmbConnections.SelectedItem = name))
                Assert.NotNull(AnswerMessage(AddressOf w.cmdConnect.PerformClick))
                Assert.True(w.cmdAddConnection.Enabled)
                Assert.False(w.cmdFinish.Enabled)
            End Using
        Finally
            App.ConnectionStore.DeleteConnection(store, name)
            Using ds As OGR.DataSource = OGR.Ogr.Open("PG:" & Environment.GetEnvironmentVariable("TEST_PG"), 1)
                ds.ExecuteSQL("DROP TABLE IF EXISTS " & table, Nothing, "")
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub GeoPackageExportMovesTheSelectedCopyUp()
        Using w As New ExportToGeoPackageWizard()
            w.Show()
            w.lst2.Items.Clear()
            w.lst2.Items.AddRange({"a", "b", "a"})
            ' The list is a, b, a and the second "a" is selected. Moving it up swaps it with b,
            ' giving a, a, b. Moving the first "a" would change nothing.
            w.lst2.SelectedIndex = 2
            w.cmd3.PerformClick()
            Assert.Equal({"a", "a", "b"}, w.lst2.Items.Cast(Of String)())
        End Using
    End Sub
End Class
