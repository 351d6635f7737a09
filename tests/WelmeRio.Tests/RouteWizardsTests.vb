Imports OSGeo

''' <summary>
''' The route and event wizards (linear referencing band) in the program: their rows, the
''' layer lists they offer for routes and calibration points, their checks, and Finish reaching the
''' engine, which answers as an unregistered install.
''' </summary>
Public Class RouteWizardsTests
    ' A GeoPackage with routes (lines), calibration points, parcels and an event table, all keyed by rid.
    Private Shared ReadOnly Gpkg As String = MakeGpkg()
    ''' <summary>
    ''' Each path is the container, a backslash and the layer name.
    ''' </summary>
    Private Shared ReadOnly Roads As String = Gpkg & "\roads"
    Private Shared ReadOnly Wells As String = Gpkg & "\wells"
    Private Shared ReadOnly Parcels As String = Gpkg & "\parcels"
    Private Shared ReadOnly Events As String = Gpkg & "\events"

    ''' <summary>
    ''' Writes four layers with the same fields into one GeoPackage. The events layer has no
    ''' geometry, so its feature text starts with "|". Each feature gets rid "1", mfrom 0 and mto
    ''' 10.
    ''' </summary>
    Private Shared Function MakeGpkg() As String
        For Each t In {Tuple.Create("roads", OGR.wkbGeometryType.wkbLineString, "LINESTRING (0 0,10 0)"),
                       Tuple.Create("wells", OGR.wkbGeometryType.wkbPoint, "POINT (5 0)"),
                       Tuple.Create("parcels", OGR.wkbGeometryType.wkbPolygon, "POLYGON ((0 0,1 0,1 1,0 0))"),
                       Tuple.Create("events", OGR.wkbGeometryType.wkbNone, "")}
            AddLayer("lr8.gpkg", t.Item1, t.Item2, 0, "rid:String mfrom:Real mto:Real", t.Item3 & "|1|0|10")
        Next
        Return IO.Path.Combine(Dir, "lr8.gpkg")
    End Function

    <Fact>
    Public Sub LinRefRowsOpenTheirWizards()
        ' Expected type names line up by position with the row names passed beside them.
        Assert.Equal({"CalibrateRoutesWizard", "ConcatenateEventsWizard", "CreateRoutesWizard", "DissolveEventsWizard", "FeaturesFromEventsWizard", "LocateFeaturesWizard"},
                     OpenRows(Function(m) m.bndLinRef, {"Calibrate Routes", "Concatenate Events", "Create Routes", "Dissolve Events", "Features From Events", "Locate Features"}))
    End Sub

    <Fact>
    Public Sub RoutesComeFromLineLayersAndCalibrationPointsFromPointLayers()
        ' Loading the host list here fixes which layers each wizard's lists offer.
        App.ResultStore.LoadHostLayers("Roads|0|FileGDB|Polyline|" & Roads & "*Wells|1|FileGDB|Point|" & Wells & "*Parcels|2|FileGDB|Polygon|" & Parcels)
        ' LocateFeaturesAlongRoutes gets (reference, input): the input layer holds the routes.
        Using w As New LocateFeaturesWizard()
            Assert.Equal({Roads}, w.InputLayerCombo.Items.Cast(Of String)())
            ' The reference list offers all three geometry types, while calibration points come
            ' only from the point layer.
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
            ' The checks ask for a usable input, then an output, then the route id field. After
            ' that, Finish is enabled.
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("45737", w.labMessage.Text)
            w.cmbLay.Text = Roads
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "routes8.shp")
            Assert.Equal("73246", w.labMessage.Text)
            w.cmbIdField.SelectedItem = "rid"
            Assert.True(w.cmdFinish.Enabled)
            ' This option also needs a measure field, so Finish goes off until one is picked.
            w.op1.PerformClick()
            Assert.Equal("71434", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            w.cmbM.SelectedItem = "mfrom"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CreateRoutesFinishTakesARouteLimitBeyondTheIntegerRange()
        Using w As New CreateRoutesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "routes8b.shp")
            w.cmbIdField.SelectedItem = "rid"
            ' 99999999999 is above the Int32 maximum of 2147483647, so the limit must be read as a
            ' wider type for Finish to get through.
            w.txtMax.Text = "99999999999"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub CalibrateRoutesRefusesAToleranceOfZero()
        Using w As New CalibrateRoutesWizard()
            w.Show()
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "calibrated8.shp")
            w.cmbRefLay.Text = Wells
            ' Zero is refused. A tolerance of 2 moves the message on, and picking the route id
            ' field moves it on again.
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
            ' The event table output is written as a .dbf.
            w.txtResult.Text = IO.Path.Combine(Dir, "dissolved8.dbf")
            w.cmbEventField.SelectedItem = "rid"
            w.cmbDissolveField.SelectedItem = "rid"
            w.cmbMFrom.SelectedItem = "mfrom"
            ' This message stays until the measure-to field is picked.
            Assert.Equal("Requires measure to value value", w.labMessage.Text)
            w.cmbMTo.SelectedItem = "mto"
            Assert.True(w.cmdFinish.Enabled)
            ' Only the start is matched because the message goes on after the result code.
            Assert.StartsWith("Route event dissolve failed (result 1)", Finish(w.cmdFinish))
            Assert.False(w.Visible)
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub
End Class
