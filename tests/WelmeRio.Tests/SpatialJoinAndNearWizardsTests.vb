''' <summary>
''' The spatial join, distance, near, allocate, spider diagram and duplicate removal wizards
''' in the program: their rows, their checks, and Finish reaching the engine, which answers as an
''' unregistered install. Data: the point, line and polygon layers of ProximityWizardsTests.
''' </summary>
Public Class SpatialJoinAndNearWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Each call checks one band, and the captions run in the same order as the expected wizard
        ' type names.
        Assert.Equal({"FeatureDistanceWizard", "NearFeatureWizard"},
                     OpenRows(Function(m) m.bndPoints, {"Feature Distance", "Near Feature"}))
        Assert.Equal({"AllocateWizard", "SpiderAttributesWizard", "SpiderDiagramWizard"},
                     OpenRows(Function(m) m.bndAllocation, {"Allocate", "Spider Attributes", "Spider Diagram"}))
        Assert.Equal({"SpatialJoinWizard"}, OpenRows(Function(m) m.bndGeoproc, {"Spatial Join"}))
        Assert.Equal({"RemoveExactDuplicatesWizard"}, OpenRows(Function(m) m.bndBasic, {"Remove Exact Duplicates"}))
    End Sub

    <Fact>
    Public Sub DuplicatesReferenceMustHaveTheInputsGeometryAndFinishReachesTheEngine()
        ' Set before the wizard runs, so the final check shows that the refused Finish cleared it.
        App.ResultStore.ResultPath = "earlier"
        Using w As New RemoveExactDuplicatesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "nodup12.shp")
            Assert.True(w.cmdFinish.Enabled)
            ' The reference is a polygon layer while the input is a line layer, so the geometry
            ' types differ and Finish is blocked.
            w.cmbRefLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal("контрольный слой не соответствует входному слою", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            ' Using the input itself as the reference gives matching geometry and enables Finish
            ' again.
            w.cmbRefLay.Text = ProximityWizardsTests.Roads
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("удаление точных дубликатов не выполнено, см. файл сообщений", Finish(w.cmdFinish))
        End Using
        ' Checked after the wizard is disposed: the refused run left ResultPath empty.
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub SpiderLinkFieldsPickedFromTheListsMustBeOnTheirLayers()
        Using w As New SpiderAttributesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "spider12.shp")
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            ' A zero tolerance is refused before the link fields are checked.
            w.txtTolerance.Text = "0"
            Assert.Equal("SpiderAttributesWizard_msg_toleranceHasNotAValidValue", w.labMessage.Text)
            w.txtTolerance.Text = "5"
            Assert.Equal("SpiderAttributesWizard_msg_selectSourceLinkField", w.labMessage.Text)
            ' A pick from the drop-down lists reruns the checks (Mono raises no TextChanged for it).
            w.cmbCentersLink.SelectedItem = "name"
            Assert.Equal("SpiderAttributesWizard_msg_selectDestinationLinkField", w.labMessage.Text)
            ' code exists on the wells reference layer, so the last check passes.
            w.cmbDestinationLinkField.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AllocateAsksForAToleranceAndAFacilityCountAboveZero()
        Using w As New AllocateWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "alloc12.shp")
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            ' A zero tolerance is refused first; the facility count is only checked once the
            ' tolerance passes.
            w.txtTolerance.Text = "0"
            Assert.Equal("47655", w.labMessage.Text)
            w.txtTolerance.Text = "10"
            w.txtNumFac.Text = "0"
            Assert.Equal("47736", w.labMessage.Text)
            w.txtNumFac.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AllocateAnswersAFacilityCountBeyondItsRangeWithTheCountMessage()
        Using w As New AllocateWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "alloc12b.shp")
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "10"
            ' 40000 gets the same message as 0, so a count outside the accepted range is reported
            ' as the count problem, and Finish stays disabled.
            w.txtNumFac.Text = "40000"
            Assert.Equal("47736", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub
End Class
