''' <summary>
''' The connect points, station points, select and flip, clean dangles and pseudo nodes,
''' buffer polylines, renode and export nodes wizards in the program: their rows, the layers they
''' offer, their checks, and Finish ending in the licence refusal. Data: the layers of ProximityWizardsTests.
''' </summary>
Public Class PolylineNodeWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' The node and line tools are spread over five bands, so each band is checked with its own
        ' rows.
        Assert.Equal({"ConnectPointsWizard"}, OpenRows(Function(m) m.bndPoints, {"Connect Points"}))
        Assert.Equal({"BufferPolylinesWizard", "CleanDangleWizard", "CleanPseudoWizard", "RenodeWizard"},
                     OpenRows(Function(m) m.bndPolylines, {"Buffer Polylines", "Clean Dangle", "Clean Pseudo", "Renode"}))
        Assert.Equal({"StationPointsWizard"}, OpenRows(Function(m) m.bndLinRef, {"Station Points"}))
        Assert.Equal({"SelectAndFlipWizard"}, OpenRows(Function(m) m.bndBasic, {"Select And Flip"}))
        Assert.Equal({"ExportNodesWizard"}, OpenRows(Function(m) m.bndInout, {"Export Nodes"}))
    End Sub

    <Fact>
    Public Sub StationPointsAndCleanDanglesOfferTheLineLayersTheirEntriesTake()
        ProximityWizardsTests.SetHostLayers()
        Using w As New StationPointsWizard()
            ' The form is not shown, so the list comes from the constructor, and only the line
            ' layer is offered.
            Assert.Equal({ProximityWizardsTests.Roads}, w.cmbLay.Items.Cast(Of String)())
        End Using
        Using w As New CleanDangleWizard()
            Assert.Equal({ProximityWizardsTests.Roads}, w.LayerComboBox.Items.Cast(Of String)())
            w.Show()
            w.LayerComboBox.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "dangles20.shp")
            w.txtDangleTol.Text = "0"
            ' A dangle tolerance of 0 is refused with 97977; 1 turns Finish on.
            Assert.Equal("97977", w.labMessage.Text)
            w.txtDangleTol.Text = "1"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New ConnectPointsWizard()
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub RenodeReadsTheEnginesNonZeroAnswerAsAFailure()
        ' The marker shows that the failed run below clears the stored result path.
        App.ResultStore.ResultPath = "earlier"
        Using w As New RenodeWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "nodes20.shp")
            ' With only the node output set, 103321 shows. Renode needs a second output for the
            ' link pieces before Finish is enabled.
            Assert.Equal("103321", w.labMessage.Text)
            w.txtLinkResult.Text = IO.Path.Combine(Dir, "pieces20.shp")
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub BufferPolylinesNeedsADistanceOrAFieldPickedFromTheList()
        Using w As New BufferPolylinesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "buffer20.shp")
            ' With the distance cleared and no field picked, the buffer has no size and 55103
            ' shows.
            w.txtBufferDistance.Text = ""
            Assert.Equal("55103", w.labMessage.Text)
            ' Mono raises no TextChanged for a pick from a drop-down list.
            w.cmbFields.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub SelectAndFlipShowsTheQueryOfTheInputLayer()
        Using w As New SelectAndFlipWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            ' A layer that does not open disables the expression box.
            Assert.False(w.txtExpression.Enabled)
            w.cmbLay.Text = ProximityWizardsTests.Roads
            ' The query prefix takes the layer name roads from the opened file.
            Assert.Equal("SELECT * FROM roads WHERE (", w.labSQLStart.Text)
            Assert.True(w.txtExpression.Enabled)
            ' A valid layer and expression box still leave Finish off until the output is set.
            Assert.False(w.cmdFinish.Enabled)
            w.txtResult.Text = IO.Path.Combine(Dir, "flipped20.shp")
            w.txtExpression.Text = "code = 1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub PointAndNodeWizardsReachTheEngine()
        Using w As New ConnectPointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "connected20.shp")
            ' The connect points wizard gives its own text for the failed run, not the shared id.
            Assert.Equal("There were nearly points found to make connection with given input layer. Please choose different input layer and adjust geo search distance. ", Finish(w.cmdFinish))
        End Using
        Using w As New StationPointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "stations20.shp")
            w.txtTolerance.Text = "2"
            Assert.StartsWith("Unable to get the uniform spaced station points", Finish(w.cmdFinish))
        End Using
        Using w As New CleanPseudoWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "pseudo20.shp")
            w.cmbDisFields.SelectedItem = "name"
            ' Picking name from cmbDisFields appends it to lst2.
            Assert.Equal({"name"}, w.lst2.Items.Cast(Of String)())
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New ExportNodesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "nodes20b.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub FieldListsMoveTheSelectedCopyOfAFieldPickedTwice()
        ' Each pick from the drop-down list appends the field, so a field can be listed twice.
        Using w As New BufferPolylinesWizard()
            w.Show()
            ' chkDissolve is checked before the layer is set, so the buffer wizard fills
            ' cmbDisFields with the layer's fields.
            w.chkDissolve.Checked = True
            w.cmbLay.Text = ProximityWizardsTests.Roads
            ' Each field is picked twice, so lst2 gets four entries in pick order, with duplicates
            ' at positions 0 and 2 and at 1 and 3.
            For Each f In {"name", "code", "name", "code"}
                w.cmbDisFields.SelectedItem = f
            Next
            ' Both wizards use the same list and button names, so one helper checks them with the
            ' same expected entries.
            AssertMovesTheSelectedCopy(w.lst2, w.cmd4, w.cmd3, {"name", "code", "name", "code"})
        End Using
        Using w As New CleanPseudoWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            For Each f In {"name", "code", "name", "code"}
                w.cmbDisFields.SelectedItem = f
            Next
            AssertMovesTheSelectedCopy(w.lst2, w.cmd4, w.cmd3, {"name", "code", "name", "code"})
        End Using
    End Sub

    <Fact>
    Public Sub LayersWithoutFieldsLeaveTheFieldGridsEmpty()
        ' AddLayer returns the GeoPackage path, and \bare names the layer inside it. The empty
        ' field spec leaves it without attribute fields.
        Dim bare As String = AddLayer("bare20.gpkg", "bare", OSGeo.OGR.wkbGeometryType.wkbLineString, 0, "", "LINESTRING (0 0,1 1)") & "\bare"
        Using w As New CleanPseudoWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            ' Roads is loaded first so the grid has rows. Switching to the bare layer must empty
            ' the grid, not keep the roads fields.
            w.cmbLay.Text = bare
            Assert.Equal(0, w.pFlexGrid.RowCount)
        End Using
        Using w As New BufferPolylinesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.cmbLay.Text = bare
            Assert.Equal(0, w.pFlexGrid.RowCount)
        End Using
    End Sub
End Class
