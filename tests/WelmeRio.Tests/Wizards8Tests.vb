Imports OSGeo

''' <summary>
''' Issue 8: the route and event wizards (linear referencing band) in the program: their rows, the
''' layer lists they offer for routes and calibration points, their checks, and Finish reaching the
''' engine, which answers as an unregistered install.
''' </summary>
Public Class Wizards8Tests
    Private Shared ReadOnly Dir As String = ProgramTests.Dir
    ' A GeoPackage with routes (lines), calibration points, parcels and an event table, all keyed by rid.
    Private Shared ReadOnly Gpkg As String = MakeGpkg()
    Private Shared ReadOnly Roads As String = Gpkg & "\roads"
    Private Shared ReadOnly Wells As String = Gpkg & "\wells"
    Private Shared ReadOnly Parcels As String = Gpkg & "\parcels"
    Private Shared ReadOnly Events As String = Gpkg & "\events"

    Private Shared Function MakeGpkg() As String
        IO.Directory.CreateDirectory(Dir)
        Dim path As String = IO.Path.Combine(Dir, "lr8.gpkg")
        If IO.File.Exists(path) Then IO.File.Delete(path)
        OGR.Ogr.RegisterAll()
        Dim ds As OGR.DataSource = OGR.Ogr.GetDriverByName("GPKG").CreateDataSource(path, Nothing)
        For Each t In {Tuple.Create("roads", OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)"),
                       Tuple.Create("wells", OGR.wkbGeometryType.wkbPoint, "POINT (5 0)"),
                       Tuple.Create("parcels", OGR.wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 0))"),
                       Tuple.Create("events", OGR.wkbGeometryType.wkbNone, "")}
            Dim lyr As OGR.Layer = ds.CreateLayer(t.Item1, Nothing, t.Item2, Nothing)
            lyr.CreateField(New OGR.FieldDefn("rid", OGR.FieldType.OFTString), 1)
            lyr.CreateField(New OGR.FieldDefn("mfrom", OGR.FieldType.OFTReal), 1)
            lyr.CreateField(New OGR.FieldDefn("mto", OGR.FieldType.OFTReal), 1)
            Dim f As New OGR.Feature(lyr.GetLayerDefn())
            f.SetField("rid", "1")
            f.SetField("mfrom", 0.0)
            f.SetField("mto", 10.0)
            If t.Item3.Length > 0 Then f.SetGeometry(OGR.Geometry.CreateFromWkt(t.Item3))
            lyr.CreateFeature(f)
        Next
        ds.Dispose()
        Return path
    End Function

    ''' <summary>Clicks Finish and returns the text the wizard shows in ResultDialog (closed by a timer).</summary>
    Friend Shared Function Finish(ByVal finishButton As Button) As String
        Dim text As String = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim d = App.AppContext.MainForms.ResultDialog
                                   If d.Visible Then text = d.labRes.Text : d.Close()
                               End Sub
            t.Start()
            finishButton.PerformClick()
        End Using
        Return text
    End Function

    ''' <summary>Opens each named row of a band with Go and returns the class names of the opened wizards.</summary>
    Friend Shared Function OpenRows(ByVal band As Func(Of App.MainForm, Button), ByVal rows() As String) As String()
        Using main As New App.MainForm()
            main.Show()
            band(main).PerformClick()
            Dim names = main.dgvWizards.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToList()
            For Each row In rows
                main.dgvWizards.ClearSelection()
                main.dgvWizards.Rows(names.IndexOf(row)).Selected = True
                main.btnGo.PerformClick()
            Next
            Dim opened = main.OwnedForms.Select(Function(f) f.GetType().Name).OrderBy(Function(n) n).ToArray()
            For Each f In main.OwnedForms
                f.Close()
            Next
            Return opened
        End Using
    End Function

    <Fact>
    Public Sub LinRefRowsOpenTheirWizards()
        Assert.Equal({"CalibrateRoutesWizard", "ConcatenateEventsWizard", "CreateRoutesWizard", "DissolveEventsWizard", "FeaturesFromEventsWizard", "LocateFeaturesWizard"},
                     OpenRows(Function(m) m.bndLinRef, {"Calibrate Routes", "Concatenate Events", "Create Routes", "Dissolve Events", "Features From Events", "Locate Features"}))
    End Sub

    <Fact>
    Public Sub RoutesComeFromLineLayersAndCalibrationPointsFromPointLayers()
        App.ResultStore.ri("Roads|0|FileGDB|Polyline|" & Roads & "*Wells|1|FileGDB|Point|" & Wells & "*Parcels|2|FileGDB|Polygon|" & Parcels)
        ' LocateFeaturesAlongRoutes gets (reference, input): the input layer holds the routes.
        Using w As New LocateFeaturesWizard()
            Assert.Equal({Roads}, w.InputLayerCombo.Items.Cast(Of String)())
            Assert.Equal({Roads, Wells, Parcels}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
        ' CalibrateRoutes gets (input, reference) as (routes, calibration points).
        Using w As New CalibrateRoutesWizard()
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Wells}, w.cmbRefLay.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub CreateRoutesAsksForEachMissingInputInTurn()
        Using w As New CreateRoutesWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("45737", w.labMessage.Text)
            w.cmbLay.Text = Roads
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "routes8.shp")
            Assert.Equal("73246", w.labMessage.Text)
            w.cmbIdField.SelectedItem = "rid"
            Assert.True(w.cmdFinish.Enabled)
            w.op1.PerformClick()
            Assert.Equal("71434", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            w.cmbM.SelectedItem = "mfrom"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CalibrateRoutesRefusesAToleranceOfZero()
        Using w As New CalibrateRoutesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "calibrated8.shp")
            w.cmbRefLay.Text = Wells
            w.txtTolerance.Text = "0"
            Assert.Equal("47655", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            Assert.Equal("70324", w.labMessage.Text)
            ' Picking from a drop-down list reruns the checks (Mono raises no TextChanged for it).
            w.cmbRouteIdField.SelectedItem = "rid"
            Assert.Equal("71316", w.labMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DissolveEventsFinishReachesTheEngineWhichRefusesTheUnregisteredInstall()
        App.ResultStore.ResultPath = "earlier"
        Using w As New DissolveEventsWizard()
            w.Show()
            w.cmbEventTable.Text = Events
            ' Every field is listed for the numeric-fields filter.
            Assert.Equal({"rid", "mfrom", "mto"}, w.cmbEventField.Items.Cast(Of String)())
            w.txtResult.Text = IO.Path.Combine(Dir, "dissolved8.dbf")
            w.cmbEventField.SelectedItem = "rid"
            w.cmbDissolveField.SelectedItem = "rid"
            w.cmbMFrom.SelectedItem = "mfrom"
            Assert.Equal("Requires measure to value value", w.labMessage.Text)
            w.cmbMTo.SelectedItem = "mto"
            Assert.True(w.cmdFinish.Enabled)
            Assert.StartsWith("Route event dissolve failed (result 1)", Finish(w.cmdFinish))
            Assert.False(w.Visible)
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub
End Class
