''' <summary>
''' The random points on polylines, point grid, vector grid and cluster polygon wizards in
''' the program: their rows, their checks, the grid types and extents they hand the engine, and
''' Finish ending in the licence refusal. Data: the layers of ProximityWizardsTests.
''' </summary>
Public Class GridAndClusterWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"CreateClusterPolygonsCWizard", "CreateClusterPolygonsSWizard"},
                     OpenRows(Function(m) m.bndPoints, {"Create Cluster Polygons C", "Create Cluster Polygons S"}))
        Assert.Equal({"PointGridWizard", "RandomPointsOnPolylineWizard", "VectorGridWizard"},
                     OpenRows(Function(m) m.bndSampling, {"Point Grid", "Random Points On Polyline", "Vector Grid"}))
    End Sub

    <Fact>
    Public Sub VectorGridOffersTheEnginesGridTypesAndTakesTheReferenceExtent()
        Using w As New VectorGridWizard()
            w.Show()
            ' The list holds exactly the engine's two types, and SQUARE is preset.
            Assert.Equal({"HEXAGON", "SQUARE"}, w.cmbGridType.Items.Cast(Of String)())
            Assert.Equal("SQUARE", w.cmbGridType.Text)
            ' Each type reaches the worker as a word it knows: hexagons have six sides, squares four.
            For Each t In {"HEXAGON", "SQUARE"}
                w.cmbGridType.Text = t
                ' Passes the combo's text straight to the grid generator, so the word shown in the
                ' list is the word the generator reads.
                Dim h = DataAccess.FeatureGenerator.CreateVectorGrid(IO.Path.Combine(Dir, "vgrid10" & t & ".shp"), w.cmbGridType.Text, 0, 0, 1, 1, 4, 2, Nothing)
                ' A closed ring repeats its first point, so a hexagon's first ring has 6 + 1 = 7
                ' points and a square's has 4 + 1 = 5.
                Assert.Equal(If(t = "HEXAGON", 7, 5), h.ActiveLayer.GetNextFeature().GetGeometryRef().GetGeometryRef(0).GetPointCount())
                ' Disposing the dataset releases the file before the next type is written.
                h.Dataset.Dispose()
            Next
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            ' Picking the reference layer copies its extent, 0 0 to 4 4, into the four boxes.
            Assert.Equal({"0", "0", "4", "4"}, {w.txtMinX.Text, w.txtMinY.Text, w.txtMaxX.Text, w.txtMaxY.Text})
            Assert.Equal("lanNeedLayer", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "vgrid10out.shp")
            w.txtSizeX.Text = "0"
            ' A zero cell size is refused. With 1, Finish reaches the engine and reports its
            ' error.
            Assert.Equal("lanNeedPositive_0", w.labMessage.Text)
            w.txtSizeX.Text = "1"
            Assert.Equal("lanErrorsOccurred", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub PointGridTakesTheReferenceExtentAndAsksForCountsInOriginMode()
        Using w As New PointGridWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal({"0", "0", "4", "4"}, {w.txtMinX.Text, w.txtMinY.Text, w.txtMaxX.Text, w.txtMaxY.Text})
            w.txtResult.Text = IO.Path.Combine(Dir, "pgrid10.shp")
            ' Message 91618 stays until the cell sizes are filled in.
            Assert.Equal("91618", w.labMessage.Text)
            w.txtSizeX.Text = "1"
            w.txtSizeY.Text = "1"
            w.opOrigin.Checked = True
            ' In origin mode a 0 in the max X box is refused with 104191, and 3 lets Finish reach
            ' the engine.
            w.txtMaxX.Text = "0"
            Assert.Equal("104191", w.labMessage.Text)
            w.txtMaxX.Text = "3"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub RandomPointsAskForTheCountFieldPickedFromTheList()
        Using w As New RandomPointsOnPolylineWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "rpts10.shp")
            ' Checking the box makes a count field required, so its message shows until one is
            ' picked.
            w.chkNumField.Checked = True
            Assert.Equal("Select points field", w.labMessage.Text)
            ' Picking from the drop-down list reruns the checks (Mono raises no TextChanged for it).
            w.cmbNumPointsField.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub ClusterPolygonsAskForAPositiveTolerance()
        Using w As New CreateClusterPolygonsCWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "clusc10.shp")
            w.txtTolerance.Text = "0"
            Assert.Equal("48169", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            ' With a positive tolerance and the concave option on, Finish reaches the engine.
            w.opConcaveA.Checked = True
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New CreateClusterPolygonsSWizard()
            w.Show()
            w.LayerComboBox.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "cluss10.shp")
            w.txtTolerance.Text = "-1"
            ' A negative tolerance is refused just as zero is.
            Assert.Equal("Cluster tolerance must be > 0", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            Assert.Equal("Task did not complete due to some errors", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub RandomPointsOnPolylineTakeOnlyAnIntegerCount()
        ' Finish turns the count into an Integer: a fraction or a count beyond that range blocks it.
        Using w As New RandomPointsOnPolylineWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "rpts10b.shp")
            For Each count In {"2.5", "3000000000"}
                ' 3000000000 is above Integer.MaxValue (2147483647), and 2.5 has a fraction. Both
                ' give the same message and keep Finish off.
                w.txtNumPoints.Text = count
                Assert.Equal("Set number of points > 0", w.labMessage.Text)
                Assert.False(w.cmdFinish.Enabled)
            Next
            ' 3 is a whole count within range, so Finish turns on.
            w.txtNumPoints.Text = "3"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
