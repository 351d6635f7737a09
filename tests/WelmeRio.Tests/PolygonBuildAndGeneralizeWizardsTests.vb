''' <summary>
''' The clean, build, centerline, aggregate, concave hull, densify and generalize polygon
''' wizards in the program: their rows, their checks, and Finish ending in the licence refusal.
''' Data: the layers of ProximityWizardsTests.
''' </summary>
Public Class PolygonBuildAndGeneralizeWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Six rows come from the polygons band; the concave hull row lives in the points band.
        Assert.Equal({"AggregatePolygonsWizard", "BuildPolygonsWizard", "CleanPolygonWizard", "CreateCenterlinesWizard", "DensifyPolygonsWizard", "GeneralizePolygonsWizard"},
                     OpenRows(Function(m) m.bndPolygons, {"Aggregate Polygons", "Build Polygons", "Clean Polygon", "Create Centerlines", "Densify Polygons", "Generalize Polygons"}))
        Assert.Equal({"CreateConcaveHullWizard"}, OpenRows(Function(m) m.bndPoints, {"Create Concave Hull"}))
    End Sub

    <Fact>
    Public Sub CleanPolygonsProposesTheLayersToleranceAndSortFields()
        Using w As New CleanPolygonWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            ' The layer's default: the longer extent side (4) / 10000.
            Assert.Equal(0.0004, CDbl(w.txtTolerance.Text), 9)
            ' The sort field list holds the layer's fields in their order.
            Assert.Equal({"name", "code"}, w.cmbFields.Items.Cast(Of String)())
            ' 45796 is the id the converters test accepts in place of the invalid output name
            ' text, since no output is set yet.
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "clean26.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub BuildPolygonsTakesLinesAndTheEngineTakesTheReferenceRegionsItOffers()
        ' The label kind the entry asks for is the polygon kind of the reference regions.
        Dim h = DataAccess.DatasetHandle.OpenDataset(ProximityWizardsTests.Parcels)
        Assert.Equal(DataAccess.RtnDatasetType.Dataset_Type_PolygonLabel, DataAccess.DatasetKind.GetDatasetType(h))
        ' The dataset is opened only to read its kind, then disposed before the wizard opens the
        ' same file.
        h.Dataset.Dispose()
        Using w As New BuildPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "built26.shp")
            ' Lines as input with no reference layer already turn Finish on, so the reference
            ' regions are optional.
            Assert.True(w.cmdFinish.Enabled)
            w.cmbRefLay.Text = IO.Path.Combine(Dir, "none26.shp")
            ' A reference path that does not exist gives 92394. Clearing the text goes back to no
            ' reference and lets Finish run.
            Assert.Equal("92394", w.labMessage.Text)
            w.cmbRefLay.Text = ""
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub CenterlinesAskForBothWidthsAndLockPartsOutside()
        Using w As New CreateCenterlinesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "center26.shp")
            ' 49630 shows while neither width is set; once the maximum is set, 95374 shows until
            ' the minimum is set too.
            Assert.Equal("49630", w.labMessage.Text)
            w.txtMax.Text = "3"
            Assert.Equal("95374", w.labMessage.Text)
            w.txtMin.Text = "1"
            w.chkSingle.Checked = True
            ' Choosing the outside option unchecks and disables chkSingle, even though it was just
            ' checked.
            w.opOut.Checked = True
            ' Or is not short-circuit here, so both flags are read and both must be False.
            Assert.False(w.chkSingle.Checked Or w.chkSingle.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub ToleranceWizardsAskForAPositiveToleranceAndFinish()
        Using w As New AggregatePolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "aggr26.shp")
            ' The aggregate wizard shows a raw key, not a translated text, while its tolerance is
            ' empty.
            Assert.Equal("TolLessAllValue", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            w.txtMaxArea.Text = "1"
            ' The refusal reaches this wizard as the key OperationFail.
            Assert.Equal("OperationFail", Finish(w.cmdFinish))
        End Using
        ' Its result texts reach the program's result dialog (not the engine object named app).
        Using w As New CreateConcaveHullWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "hull26.shp")
            w.txtTolerance.Text = "0"
            Assert.Equal("Point tolerance must be and positive", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            ' Only the start of the text is checked, since the rest of the answer may vary.
            Assert.StartsWith("Errors occurred", Finish(w.cmdFinish))
        End Using
        Using w As New DensifyPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "dens26.shp")
            w.txtTolerance.Text = "-1"
            ' A negative tolerance is refused just as zero is in the other wizards.
            Assert.Equal("Некорректное значение величины отклонения", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            Assert.StartsWith("Error GeoValid", Finish(w.cmdFinish))
        End Using
        Using w As New GeneralizePolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "gen26.shp")
            w.txtTolerance.Text = "0"
            ' The generalize wizard reports its zero tolerance by numeric id, unlike the text
            ' messages above.
            Assert.Equal("96144", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub
End Class
