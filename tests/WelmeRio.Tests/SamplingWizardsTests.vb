Imports OSGeo

''' <summary>
''' The tiles, grids and points-in-polygons wizards (sampling band) in the program: their
''' rows, the angle sources they hand the engine, their checks, and Finish reaching the engine.
''' </summary>
Public Class SamplingWizardsTests
    ' A GeoPackage holding one polygon (0 0)-(100 50) with an integer field n.
    Private Shared ReadOnly Parcels As String = AddLayer("grid9.gpkg", "parcels", OGR.wkbGeometryType.wkbPolygon, 0, "n:Integer",
                                                         "POLYGON ((0 0,100 0,100 50,0 50,0 0))|4") & "\parcels"

    <Fact>
    Public Sub SamplingRowsOpenTheirWizards()
        Assert.Equal({"CreateTilesWizard", "PointGridsInPolygonsWizard", "RandomPointsInPolygonsWizard", "SquareGridsInPolygonsWizard", "UniformPointsInPolygonsWizard"},
                     OpenRows(Function(m) m.bndSampling, {"Create Tiles", "Point Grids In Polygons", "Random Points In Polygons", "Square Grids In Polygons", "Uniform Points In Polygons"}))
    End Sub

    <Fact>
    Public Sub AngleSourcesAreTheWordsTheEngineTellsApart()
        ' The engine turns a grid along the polygon's longest hull side or its smallest enclosing
        ' rectangle for the square grids wizard's entries 106141 and 106118, and randomly for "random".
        Using square As New SquareGridsInPolygonsWizard(), points As New PointGridsInPolygonsWizard(), uniform As New UniformPointsInPolygonsWizard()
            ' Skip(2) drops the first two entries, so only the third and fourth are compared, and
            ' the check fails if the list grows past four items.
            Assert.Equal({"106141", "106118"}, square.cmbAngleFrom.Items.Cast(Of String)().Skip(2))
            Assert.Equal({"106141", "106118"}, points.cmbAngleFrom.Items.Cast(Of String)().Skip(2))
            ' Items is zero-based, so index 3 is the fourth entry of the uniform points wizard's
            ' angle list.
            Assert.Equal("random", uniform.cmbAngleFrom.Items(3))
        End Using
    End Sub

    <Fact>
    Public Sub CreateTilesTakesTheExtentFromTheReferenceLayerAndAsksForCountsInOriginMode()
        ' The message label follows the order in which the wizard checks its fields: output first,
        ' then input, then the input layer's existence, then sizes, then the origin-mode counts.
        Using w As New CreateTilesWizard()
            w.Show()
            w.txtSizeX.Text = "10"
            ' With only a tile size typed, the first missing piece reported is the output path.
            Assert.Equal("needoutput", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "tiles9.shp")
            Assert.Equal("needinput", w.labMessage.Text)
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            ' A path to a file that does not exist is refused as a wrong layer rather than as a
            ' missing input.
            Assert.Equal("wronglayer", w.labMessage.Text)
            w.cmbLay.Text = Parcels
            ' Picking the parcels layer copies its polygon's bounds into the four extent boxes: 0
            ' 0 100 50.
            Assert.Equal({"0", "0", "100", "50"}, {w.txtMinX.Text, w.txtMinY.Text, w.txtMaxX.Text, w.txtMaxY.Text})
            Assert.True(w.cmdFinish.Enabled)
            ' A zero tile size is refused even though the rest of the form is complete.
            w.txtSizeX.Text = "0"
            Assert.Equal("dimensmessage", w.labMessage.Text)
            w.txtSizeX.Text = "10"
            ' In origin mode the max boxes are read as counts, so the copied extents 100 and 50 no
            ' longer pass. Once MaxX is 3, the check moves on to the Y message, and MaxY 2 clears
            ' it.
            w.opOrigin.Checked = True
            Assert.Equal("messNumCount32", w.labMessage.Text)
            w.txtMaxX.Text = "3"
            Assert.Equal("messNumCount35", w.labMessage.Text)
            w.txtMaxY.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UniformPointsNeedAPositiveCountOrACountField()
        Using w As New UniformPointsInPolygonsWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "uniform9.shp")
            ' The count box starts at a value that does not pass, so a layer and an output alone
            ' leave this message showing.
            Assert.Equal("Number of points should be greater than zero", w.labMessage.Text)
            ' Ticking the count-field option swaps the count check for a check that a field is
            ' chosen.
            w.chkNumField.Checked = True
            Assert.Equal("Select NumPoints field in input layer first", w.labMessage.Text)
            ' n is the integer field of the parcels layer, so choosing it satisfies the field
            ' check.
            w.cmbSize.SelectedItem = "n"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CreateTilesFinishReachesTheEngineWhichRefusesTheUnregisteredInstall()
        Using w As New CreateTilesWizard()
            w.Show()
            w.txtSizeX.Text = "10"
            w.txtResult.Text = IO.Path.Combine(Dir, "tiles9.shp")
            w.cmbLay.Text = Parcels
            ' Finish runs the engine, which refuses, and the text it returns is compared here.
            Assert.Equal("errproc", Finish(w.cmdFinish))
            ' The wizard is hidden after Finish even when the engine refuses.
            Assert.False(w.Visible)
        End Using
        ' Checked after the Using block, so a refused run is shown to leave no output file behind.
        Assert.False(IO.File.Exists(IO.Path.Combine(Dir, "tiles9.shp")))
    End Sub

    <Fact>
    Public Sub RandomPointsInPolygonsTakeOnlyAnIntegerCount()
        ' Finish turns the count into an Integer: text beyond that range or with a fraction blocks it.
        Using w As New RandomPointsInPolygonsWizard()
            w.Show()
            w.cmbLay.Text = Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "random9.shp")
            ' 3000000000 is above Integer.MaxValue (2147483647), and 2.5 has a fraction. Each
            ' fails the conversion to Integer, and both give the same message.
            For Each count In {"3000000000", "2.5"}
                w.txtNumPoints.Text = count
                Assert.Equal("Укажите целое число больше нуля для максимального количества точек", w.labMessage.Text)
                Assert.False(w.cmdFinish.Enabled)
            Next
            ' A small whole number clears the message, and Finish is enabled again.
            w.txtNumPoints.Text = "3"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
