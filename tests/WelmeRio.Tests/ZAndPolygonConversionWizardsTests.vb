Imports OSGeo

''' <summary>
''' The Z/ZM, polygons to points and polylines to polygons wizards in the program: their
''' rows, their checks, the options they hand the engine, and Finish reaching the engine, which
''' answers as an unregistered install.
''' </summary>
Public Class ZAndPolygonConversionWizardsTests
    ' A point layer with a real field z and an integer field code.
    Private Shared ReadOnly Pts As String = AddLayer("z24.gpkg", "pts", OGR.wkbGeometryType.wkbPoint, 0, "z:Real code:Integer", "POINT (1 1)|2.5") & "\pts"

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' OpenRows sorts by class name, so the expected names are alphabetical rather than in the
        ' order the rows were clicked.
        Assert.Equal({"PointsToPointsZMWizard", "PolygonsToPointsWizard", "PolylinesToPolygonsWizard", "ShapesToShapesZWizard"},
                     OpenRows(Function(m) m.bndConvert, {"Points To Points ZM", "Polygons To Points", "Polylines To Polygons", "Shapes To Shapes Z"}))
    End Sub

    <Fact>
    Public Sub ZFieldsMustBeOnTheLayerAndShapesToZTakesOnlyARealField()
        Using w As New ShapesToShapesZWizard()
            w.Show()
            w.cmbLay.Text = Pts
            w.txtResult.Text = IO.Path.Combine(Dir, "z24.shp")
            Assert.Equal("You need to select field first.", w.labMessage.Text)
            ' The Z field is typed into cmbZ.Text. The Integer field code is refused, and the Real
            ' field z is then accepted.
            w.cmbZ.Text = "code"
            Assert.Equal("Field must be have floating type.", w.labMessage.Text)
            w.cmbZ.Text = "z"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New PointsToPointsZMWizard()
            w.Show()
            w.cmbLay.Text = Pts
            w.txtResult.Text = IO.Path.Combine(Dir, "zm24.shp")
            ' Before any M field is set, "58889" shows. Typing "none" for M gives "58962", and the
            ' Integer field code is accepted as M.
            Assert.Equal("58889", w.labMessage.Text)
            w.cmbM.Text = "none"
            Assert.Equal("58962", w.labMessage.Text)
            w.cmbM.Text = "code"
            Assert.True(w.cmdFinish.Enabled)
            ' Changing Z to "none" after Finish was on brings back a refusal, "57086", so Z edits
            ' rerun the check.
            w.cmbZ.Text = "none"
            Assert.Equal("57086", w.labMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PolygonsToPointsHandsTheEngineItsVerticesAndCentroidsOptions()
        ' Each option gets its own wizard run inside Logged, whose returned text is searched
        ' below.
        For Each opt In {"opVertices", "opCenters", "opLabels"}
            Dim log As String = PointAndLineConversionWizardsTests.Logged(
                Sub()
                    Using w As New PolygonsToPointsWizard()
                        w.Show()
                        w.cmbLay.Text = ProximityWizardsTests.Parcels
                        w.txtResult.Text = IO.Path.Combine(Dir, "pp24.shp")
                        ' Controls.Find with True searches nested containers, so the radio button
                        ' is found wherever it sits on the form.
                        CType(w.Controls.Find(opt, True)(0), RadioButton).Checked = True
                        ' All three options show "ERROR!" on Finish, so only the log tells them
                        ' apart.
                        Assert.Equal("ERROR!", Finish(w.cmdFinish))
                    End Using
                End Sub)
            ' Labels has no engine option; the other two reach the licence check.
            Assert.Equal(opt = "opLabels", log.Contains("Invalid polygon-to-point conversion option"))
        Next
    End Sub

    <Fact>
    Public Sub ForcedClosingAsksForAPositiveToleranceAndFinishReachesTheEngine()
        ' A non-empty ResultPath is set first so that the final assertion can show the failed
        ' Finish clears it.
        App.ResultStore.ResultPath = "earlier"
        Using w As New PolylinesToPolygonsWizard()
            w.Show()
            w.LayerComboBox.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "pg24.shp")
            ' Finish is on before forced closing is checked, so the tolerance only matters while
            ' chkForce is set.
            Assert.True(w.cmdFinish.Enabled)
            w.chkForce.Checked = True
            ' A single space counts as no tolerance. The check then gives separate messages for
            ' blank, zero and non-numeric values.
            w.txtTolerance.Text = " "
            Assert.Equal("Specify a tolerance distance", w.labMessage.Text)
            w.txtTolerance.Text = "0"
            Assert.Equal("Tolerance distance has to be positive", w.labMessage.Text)
            w.txtTolerance.Text = "x"
            Assert.Equal("Insert a number value to have a tolerance distance", w.labMessage.Text)
            w.txtTolerance.Text = "0.5"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal(" Polygon layer not created, Check inputs and Retry ", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub
End Class
