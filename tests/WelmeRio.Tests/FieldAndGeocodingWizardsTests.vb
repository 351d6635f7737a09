''' <summary>
''' The order, redefine and delete fields, reverse geocoding, perpendiculars and point
''' intersection wizards in the program: their rows, their checks, the values they hand the engine,
''' and Finish ending in the licence refusal. Data: the point, line and polygon layers of ProximityWizardsTests.
''' </summary>
Public Class FieldAndGeocodingWizardsTests

    ''' <summary>The engine's run log as its Log screen shows it.</summary>
    Friend Shared Function EngineLog() As String
        ' Opens the log form, reads its text box and closes the form at End Using, so callers get
        ' the log as plain text.
        Using f As New DataAccess.LogForm()
            f.Show()
            Return f.logTB.Text
        End Using
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"DeleteMultipleFieldsWizard", "OrderFieldsWizard", "RedefineFieldsWizard"},
                     OpenRows(Function(m) m.bndFields, {"Delete Multiple Fields", "Order Fields", "Redefine Fields"}))
        Assert.Equal({"PerpendicularsWizard"}, OpenRows(Function(m) m.bndPolylines, {"Perpendiculars"}))
        Assert.Equal({"PointIntersectionWizard"}, OpenRows(Function(m) m.bndGeoproc, {"Point Intersection"}))
        Assert.Equal({"ReverseGeocodeWizard"}, OpenRows(Function(m) m.bndMisc, {"Reverse Geocode"}))
    End Sub

    <Fact>
    Public Sub OrderFieldsNeedsAFieldListAndFinishReachesTheEngine()
        Using w As New OrderFieldsWizard()
            w.Show()
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("MSG_WZ_INPUT_INEXISTENT_miss", w.labMessage.Text)
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "ordered19.shp")
            Assert.Equal("MSG_dissolveFieldsEmpty_WZ", w.labMessage.Text)
            ' Each pick from the drop-down appends that field to lst2, so two picks give both
            ' fields in the order picked.
            w.cmbDisFields.SelectedItem = "code"
            w.cmbDisFields.SelectedItem = "name"
            Assert.Equal({"code", "name"}, w.lst2.Items.Cast(Of String)())
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("ERROR_OCCURRED_DURING_OPERATION_occurred", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub RedefineFieldsListsTheInputsFieldsAndMakesTypedNamesUsable()
        Using w As New RedefineFieldsWizard()
            w.Show()
            ' Roads has the fields name (String) and code (Integer). In the grid, column 0 holds
            ' the old name, column 1 the new name and column 2 the type.
            w.cmbLay.Text = ProximityWizardsTests.Roads
            Assert.False(w.panDissolve.Visible)
            w.txtResult.Text = IO.Path.Combine(Dir, "redefined19.shp")
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal({"name|String", "code|Integer"},
                         w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & "|" & r.Cells(2).Value))
            ' A new name with other symbols, or one an earlier row already takes, is made usable.
            w.pFlexGrid.Item(1, 0).Value = "road name"
            ' The second row's new name matches the first row's rewritten name except for case.
            w.pFlexGrid.Item(1, 1).Value = "ROAD_NAME"
            ' Appending a space changes the result text to rerun the checks, and that rerun
            ' rewrites the new names.
            w.txtResult.Text &= " "
            ' Worked example: "road name" has its space replaced and becomes road_name.
            ' "ROAD_NAME" matches that name when case is ignored, so it gets the suffix _1.
            Assert.Equal({"road_name", "ROAD_NAME_1"}, w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value)))
            Assert.Equal(" Произошли ошибки при слиянии", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteMultipleFieldsNeedsAPickedField()
        Using w As New DeleteMultipleFieldsWizard()
            w.Show()
            w.LayerCombo.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "deleted19.shp")
            ' Finish stays off while no field is picked.
            Assert.Equal("select one or more field names", w.labMessage.Text)
            w.lstFields.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteMultipleFieldsDropsTheFieldsOfTheLayerBefore()
        Using w As New DeleteMultipleFieldsWizard()
            w.Show()
            w.LayerCombo.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "deleted19b.shp")
            w.lstFields.SelectedItem = "code"
            ' Switching to a missing layer empties the field list, so the field picked on Wells is
            ' not carried over.
            w.LayerCombo.Text = IO.Path.Combine(Dir, "none19.shp")
            Assert.Empty(w.lstFields.Items)
        End Using
    End Sub

    <Fact>
    Public Sub ReverseGeocodingSendsTheAddressKindTheEngineAsksFieldsFor()
        ' The engine refuses the two- and four-field kinds without their range fields (entries 64153,
        ' 64338), before its licence check.
        For Each kind In {Tuple.Create(0, "64153"), Tuple.Create(1, "64338")}
            ' Taking the log length before each run lets Substring(before) hold only the entries
            ' that this run adds.
            Dim before As Integer = EngineLog().Length
            Using w As New ReverseGeocodeWizard()
                w.Show()
                w.cmbLay.Text = ProximityWizardsTests.Wells
                w.txtResult.Text = IO.Path.Combine(Dir, "geocoded19.shp")
                w.cmbRefLay.Text = ProximityWizardsTests.Roads
                ' A zero tolerance is refused with ErrMsg31, and 5 then passes.
                w.txtTolerance.Text = "0"
                Assert.Equal("ErrMsg31", w.labMessage.Text)
                w.txtTolerance.Text = "5"
                ' Kind 0 picks opTyp2 and kind 1 picks opTyp3, the two-field and four-field
                ' address kinds.
                If kind.Item1 = 0 Then w.opTyp2.PerformClick() Else w.opTyp3.PerformClick()
                Assert.True(w.cmdFinish.Enabled)
                Assert.Equal("ErrMsg21", Finish(w.cmdFinish))
            End Using
            ' The engine's refusal entry for that kind must appear among the new log lines.
            Assert.Contains(kind.Item2, EngineLog().Substring(before))
        Next
    End Sub

    <Fact>
    Public Sub PerpendicularsAndPointIntersectionCheckBothLayersAndReachTheEngine()
        Using w As New PerpendicularsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "perp19.shp")
            ' Before the reference layer is set the message is 51033. After it is set, 47655
            ' remains until the tolerance is given.
            Assert.Equal("51033", w.labMessage.Text)
            w.cmbRefLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal("47655", w.labMessage.Text)
            w.txtTolerance.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New PointIntersectionWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "inter19.shp")
            w.cmbRefLay.Text = IO.Path.Combine(Dir, "none.shp")
            ' A reference path that does not exist is refused before Finish can turn on.
            Assert.Equal("strINPUTBADNAME", w.labMessage.Text)
            w.cmbRefLay.Text = ProximityWizardsTests.Roads
            Assert.True(w.cmdFinish.Enabled)
            ' With a real reference layer, Finish gets as far as strLYRNOTOK.
            Assert.Equal("strLYRNOTOK", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub OrderFieldsMovesNothingWhenNoFieldIsSelected()
        Using w As New OrderFieldsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.cmbDisFields.SelectedItem = "code"
            w.lst2.SelectedIndex = 0
            ' All refills the list with nothing selected, and the move buttons stay on.
            w.cmdAll.PerformClick()
            ' ToArray takes a snapshot, so the list can be compared with it after the moves.
            Dim listed = w.lst2.Items.Cast(Of String)().ToArray()
            Assert.Equal(-1, w.lst2.SelectedIndex)
            Assert.True(w.cmd4.Enabled)
            ' With SelectedIndex at -1, both move buttons leave the order exactly as in the
            ' snapshot.
            w.cmd4.PerformClick()
            w.cmd3.PerformClick()
            Assert.Equal(listed, w.lst2.Items.Cast(Of String)())
        End Using
    End Sub
End Class
