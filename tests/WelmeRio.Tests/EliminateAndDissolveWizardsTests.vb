Imports OSGeo

''' <summary>
''' The eliminate, adjacency, advanced polygons to polylines, characteristics, clean gaps,
''' fill holes and dissolve wizards in the program: their rows, their checks, and Finish reaching the
''' engine, which answers as an unregistered install.
''' </summary>
Public Class EliminateAndDissolveWizardsTests
    ' Two squares side by side, 2 x 2 (thickness 2 area / perimeter = 1) and 4 x 4 (thickness 2).
    Private Shared ReadOnly Squares As String = AddLayer("sq25.gpkg", "sq", OGR.wkbGeometryType.wkbPolygon, 0, "code:Integer",
                                                         "POLYGON ((0 0,2 0,2 2,0 2,0 0))|1", "POLYGON ((2 0,6 0,6 4,2 4,2 0))|1") & "\sq"

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"CleanGapsWizard", "FillPolygonHolesWizard", "GetAdjacentPolygonsWizard", "PolygonCharacteristicsWizard"},
                     OpenRows(Function(m) m.bndPolygons, {"Clean Gaps", "Fill Polygon Holes", "Get Adjacent Polygons", "Polygon Characteristics"}))
        Assert.Equal({"PolygonToPolylineAdvancedWizard"}, OpenRows(Function(m) m.bndConvert, {"Polygon To Polyline Advanced"}))
        Assert.Equal({"DissolvePolygonsWizard", "EliminatePolygonsWizard"},
                     OpenRows(Function(m) m.bndGeoproc, {"Dissolve Polygons", "Eliminate Polygons"}))
    End Sub

    <Fact>
    Public Sub PolygonToolsAskForAnInputThatOpensAndAnOutputAndTakeTheLayersTolerance()
        Dim wizards As Form() = {New GetAdjacentPolygonsWizard(), New PolygonToPolylineAdvancedWizard(), New PolygonCharacteristicsWizard(),
                                 New CleanGapsWizard(), New FillPolygonHolesWizard(), New DissolvePolygonsWizard()}
        For Each w In wizards
            w.Show()
            Dim c = Function(name As String) w.Controls.Find(name, True)(0)
            c("cmbLay").Text = IO.Path.Combine(Dir, "none.shp")
            Assert.False(c("cmdFinish").Enabled)
            c("cmbLay").Text = ProximityWizardsTests.Parcels
            Assert.False(c("cmdFinish").Enabled)
            c("txtResult").Text = IO.Path.Combine(Dir, "poly25.shp")
            Assert.True(c("cmdFinish").Enabled)
            ' Picking the layer puts its default tolerance (longer extent side / 10000) in the box.
            If TypeOf w Is PolygonToPolylineAdvancedWizard OrElse TypeOf w Is CleanGapsWizard Then Assert.Equal(0.0004, CDbl(c("txtTolerance").Text), 9)
            w.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub EliminateNeedsASelectionAndAFieldToMergeByAndFinishReachesTheEngine()
        App.ResultStore.ResultPath = "earlier"
        Using w As New EliminatePolygonsWizard()
            w.Show()
            w.cmbLay.Text = Squares
            w.txtResult.Text = IO.Path.Combine(Dir, "elim25.shp")
            Assert.Equal("Str_Eliminate_SelectionMissing", w.labMessage.Text)
            ' Linear thickness shows the layer's range and proposes 1.2 x the thinnest.
            w.opThickness.PerformClick()
            Assert.Equal("Str_Eliminate_SelectionMissingAlt", w.labMessage.Text)
            Assert.Equal({"Min: 1", "Max: 2", "1.2"}, {w.labMin.Text.TrimEnd("0"c, "."c), w.labMax.Text.TrimEnd("0"c, "."c), w.txtRatio.Text.TrimEnd("0"c)})
            ' Counting reads the range back from the labels: the 2 x 2 square is up to 1.5 thick.
            w.txtRatio.Text = "1.5"
            w.cmdRatio.PerformClick()
            Assert.Equal("1", w.labSelected.Text)
            Assert.True(w.cmdFinish.Enabled)
            w.opField.PerformClick()
            Assert.Equal("Str_Eliminate_FieldRequired", w.labMessage.Text)
            w.cmbFields.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Str_OperationFailed", Finish(w.cmdFinish))
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub DissolveFieldListFollowsTheLayerAndMovesTheSelectedCopy()
        Dim bare As String = AddLayer("bare25.gpkg", "bare", OGR.wkbGeometryType.wkbPolygon, 0, "", "POLYGON ((0 0,2 0,2 2,0 2,0 0))") & "\bare"
        Using w As New DissolvePolygonsWizard()
            w.Show()
            w.cmbLay.Text = Squares
            w.cmbDisFields.SelectedItem = "code"
            w.lst2.Items.AddRange({"b", "code", "c"})
            ' The selected later copy of "code" moves; the first copy stays first.
            AssertMovesTheSelectedCopy(w.lst2, w.cmd4, w.cmd3, {"code", "b", "code", "c"})
            ' A layer without fields gives an empty grid and drops the fields picked on the layer before.
            w.cmbLay.Text = bare
            Assert.Equal(0, w.pFlexGrid.RowCount)
            Assert.Empty(w.lst2.Items)
        End Using
    End Sub

    <Fact>
    Public Sub EliminateCountsTheFeaturesTheConditionMatches()
        Using w As New EliminatePolygonsWizard()
            w.Show()
            w.cmbLay.Text = Squares
            w.txtResult.Text = IO.Path.Combine(Dir, "elimcount25.shp")
            Assert.Equal("SELECT * FROM sq WHERE 1=1", w.labSQLStart.Text)
            ' The count query runs without an error box, and its count lets Finish through.
            w.txtExpression.Text = "code = 1"
            Assert.Null(AnswerMessage(AddressOf w.Button1.PerformClick))
            Assert.Equal("2", w.labSelected.Text)
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EliminateWantsANewCountAfterTheThresholdChanges()
        Using w As New EliminatePolygonsWizard()
            w.Show()
            w.cmbLay.Text = Squares
            w.txtResult.Text = IO.Path.Combine(Dir, "elimratio25.shp")
            w.opThickness.PerformClick()
            w.txtRatio.Text = "1.5"
            w.cmdRatio.PerformClick()
            Assert.True(w.cmdFinish.Enabled)
            ' The count was for 1.5; a cleared box would reach Finish's number conversion.
            w.txtRatio.Text = ""
            Assert.Equal("Str_Eliminate_SelectionMissingAlt", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
