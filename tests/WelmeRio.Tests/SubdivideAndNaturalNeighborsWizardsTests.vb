''' <summary>
''' The subdivide polygons and connect natural neighbours wizards in the program: their
''' rows, the layers they offer, their checks, and Finish reaching the engine, which answers as an
''' unregistered install. Layers: ProximityWizardsTests' GeoPackage (wells, roads, parcels; fields name, code).
''' </summary>
Public Class SubdivideAndNaturalNeighborsWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizardsWhichOfferPointsToConnectAndPolygonsToSubdivide()
        ' OpenRows returns the class names of the forms the main window owns after Go, so a
        ' one-item array means the row opened exactly one wizard.
        Assert.Equal({"ConnectNaturalNeighborsWizard"}, OpenRows(Function(m) m.bndPoints, {"Connect Natural Neighbors"}))
        Assert.Equal({"SubdividePolygonsWizard"}, OpenRows(Function(m) m.bndPolygons, {"Subdivide Polygons"}))
        ' The assertions below read cmbLay.Items straight after New, without Show, so the host
        ' layers must be set before each wizard is built.
        ProximityWizardsTests.SetHostLayers()
        ' ConnectNaturalNeighbors refuses any input but points.
        Using w As New ConnectNaturalNeighborsWizard()
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
        End Using
        Using w As New SubdividePolygonsWizard()
            ' Of the three shared layers, the subdivide wizard lists only parcels.
            Assert.Equal({ProximityWizardsTests.Parcels}, w.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub SubdivideAsksForAPositiveCountOrAPickedCountField()
        Using w As New SubdividePolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            ' Choosing the layer fills the count-field combo with that layer's fields, in layer
            ' order.
            Assert.Equal({"name", "code"}, w.cmbNumSubdivisionsField.Items.Cast(Of String)())
            Assert.Equal("Please initialize output dataset name", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "sub31.shp")
            ' Setting the output name alone turns Finish on, so the count box starts with a value
            ' its check accepts.
            Assert.True(w.cmdFinish.Enabled)
            w.txtNumSubdivisions.Text = "0"
            Assert.Equal("The number of subdivisions must be positive", w.labMessage.Text)
            ' Checking chkNumField moves the check from the typed count to the field combo. The 0
            ' still in the count box is no longer reported; the empty field choice is.
            w.chkNumField.Checked = True
            Assert.Equal("The number of subdivisions fields is empty", w.labMessage.Text)
            w.cmbNumSubdivisionsField.SelectedItem = "code"
            ' Picking code turns Finish on even though the typed count is still 0, because field
            ' mode ignores that box.
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FinishReachesTheEngineWhichRefusesTheUnregisteredInstall()
        ' ResultPath gets a non-empty value first so that the assertion after the run can show the
        ' failed Finish resets it.
        App.ResultStore.ResultPath = "earlier"
        Using w As New SubdividePolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "sub31.shp")
            ' The engine's failure text, not the input check's (which once got a settings file as reference layer).
            Assert.Equal("dns", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
        Using w As New ConnectNaturalNeighborsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "nn31.shp")
            ' A tolerance of 0 is refused with "45845". The 2.5 below is accepted and carried
            ' through to the engine.
            w.txtTolerance.Text = "0"
            Assert.Equal("45845", w.labMessage.Text)
            w.txtTolerance.Text = "2.5"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        ' Neither refused run left an output shapefile in Dir.
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "sub31.shp")) OrElse IO.File.Exists(IO.Path.Combine(Dir, "nn31.shp")))
    End Sub

    <Fact>
    Public Sub SubdivideFinishTakesADecimalCountItsCheckAccepts()
        Using w As New SubdividePolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "sub31d.shp")
            ' 2.5 is not a whole count, yet the check accepts it, and Finish converts it without
            ' throwing and gets the same engine answer "dns" as the default count.
            w.txtNumSubdivisions.Text = "2.5"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("dns", Finish(w.cmdFinish))
        End Using
    End Sub
End Class
