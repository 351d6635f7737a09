''' <summary>
''' The point tools (clean, DBSCAN clusters,
''' disperse, angle and position, rectangles, regular polygons, snap) in the program: their rows,
''' their checks, and Finish reaching their entry points, which answer as an unregistered install.
''' Data: the point, line and polygon layers of ProximityWizardsTests.
''' </summary>
Public Class PointToolWizardsTests

    Private Shared Function Out(ByVal sName As String) As String
        ' Out("snap") gives snap32.shp under Dir. The other classes use the suffixes 23, 26, 27
        ' and 20, so their output files do not share names.
        Return IO.Path.Combine(Dir, sName & "32.shp")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Each OpenRows call checks one menu band, picked by the selector, against the wizard
        ' types its labelled rows open.
        Assert.Equal({"CleanPointWizard", "CreateClustersDBScan", "PointAngleAndPositionWizard", "SnapPointsWizard"},
                     OpenRows(Function(m) m.bndPoints, {"Clean Point", "Create Clusters DB Scan", "Point Angle And Position", "Snap Points"}))
        Assert.Equal({"PointsToRectanglesWizard", "PointsToRegularPolygonsWizard"},
                     OpenRows(Function(m) m.bndConvert, {"Points To Rectangles", "Points To Regular Polygons"}))
        Assert.Equal({"DispersePointsWizard"}, OpenRows(Function(m) m.bndSampling, {"Disperse Points"}))
    End Sub

    <Fact>
    Public Sub DistancesAndCountsMustBeAboveZero()
        ' Each wizard first gets a valid layer and output, so only the value under test fails and
        ' labMessage shows that check's id.
        Using w As New CreateClustersDBScan()
            w.Show()
            w.LayerComboBox.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("dbscan")
            w.txtTolerance.Text = "0"
            Assert.Equal("48169", w.labMessage.Text)
            ' The tolerance is made valid so the next message comes from MinPoints = 0. A zero
            ' tolerance is reported before the point count.
            w.txtTolerance.Text = "2"
            w.txtMinPoints.Text = "0"
            Assert.Equal("48692", w.labMessage.Text)
        End Using
        Using w As New DispersePointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("disperse")
            w.txtTolerance.Text = "0"
            Assert.Equal("91993", w.labMessage.Text)
        End Using
        Using w As New PointAngleAndPositionWizard()
            w.Show()
            w.InputLayerCombo.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("angle")
            ' With no reference layer yet, the check stops at 51033 before it reaches the
            ' tolerance. Setting cmbRefLay lets the tolerance check run.
            Assert.Equal("51033", w.labMessage.Text)
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "0"
            Assert.Equal("47655", w.labMessage.Text)
        End Using
        Using w As New SnapPointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("snap")
            ' Snap takes a line layer as its reference, so Roads is set here while the input stays
            ' the point layer.
            w.cmbRefLay.Text = ProximityWizardsTests.Roads
            w.txtTolerance.Text = "0"
            Assert.Equal("80744", w.labMessage.Text)
        End Using
        Using w As New PointsToRegularPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("regular")
            ' Two sides gives 91488. The next test gets the same id for 3.5, so one message covers
            ' both a count too small and a count with decimals.
            w.txtSides.Text = "2"
            Assert.Equal("91488", w.labMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CountsBeyondTheIntegerRangeOrWithDecimalsAreCheckedNotThrown()
        Using w As New CreateClustersDBScan()
            w.Show()
            w.LayerComboBox.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("dbscan")
            w.txtTolerance.Text = "2"
            ' 40000 is past the Short range of -32768 to 32767 and is still accepted, so the count
            ' check does not throw on it.
            w.txtMinPoints.Text = "40000"
            Assert.True(w.cmdFinish.Enabled)
            ' 1.5 gets the same message as 0. A fractional count is refused, not rounded to 2.
            w.txtMinPoints.Text = "1.5"
            Assert.Equal("48692", w.labMessage.Text)
        End Using
        Using w As New PointsToRegularPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("regular")
            w.txtSides.Text = "3.5"
            Assert.Equal("91488", w.labMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SizesPickedFromAFieldListAreRechecked()
        ' Mono raises no TextChanged for a pick from a drop-down list.
        Using w As New PointsToRectanglesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("rect")
            ' Length is typed as a number. Checking chkWidth then makes width come from a field,
            ' and the check asks for the width until cmbWidth has a pick.
            w.txtLength.Text = "3"
            w.chkWidth.Checked = True
            Assert.Equal("Enter the width", w.labMessage.Text)
            w.cmbWidth.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
            ' Length behaves the same way: switching it to a field turns Finish off again until a
            ' field is picked.
            w.chkLength.Checked = True
            Assert.Equal("Enter the length", w.labMessage.Text)
            w.cmbLength.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New PointsToRegularPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("regular")
            ' Checking chkSize with no size field picked gives 91569. The pick below must clear it
            ' without any typing.
            w.chkSize.Checked = True
            Assert.Equal("91569", w.labMessage.Text)
            w.cmbSize.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FinishReachesEachEntryPointWhichRefusesTheUnregisteredInstall()
        ' Each Finish answer is collected and compared once at the end, so a mismatch shows all
        ' seven answers together.
        Dim refusals As New List(Of String)
        App.ResultStore.ResultPath = "earlier"
        Using w As New CleanPointWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("clean")
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New CreateClustersDBScan()
            w.Show()
            ' The parcels layer is typed, not picked from the list, and Finish still gives the
            ' same answer as the point inputs.
            w.LayerComboBox.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = Out("dbscan")
            w.txtTolerance.Text = "2"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New DispersePointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("disperse")
            w.txtTolerance.Text = "1"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New PointAngleAndPositionWizard()
            w.Show()
            w.InputLayerCombo.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("angle")
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "5"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New PointsToRectanglesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = Out("rect")
            w.txtWidth.Text = "2"
            w.txtLength.Text = "3"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New PointsToRegularPolygonsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("regular")
            w.txtSize.Text = "2"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        Using w As New SnapPointsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = Out("snap")
            w.cmbRefLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "1"
            refusals.Add(Finish(w.cmdFinish))
        End Using
        ' Enumerable.Repeat builds seven copies of 45502, one per wizard in the order they ran.
        ' The empty path then shows that the earlier marker was cleared.
        Assert.Equal(Enumerable.Repeat("45502", 7), refusals)
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub RectanglesOfferThePointLayersTheirEntryTakes()
        ' PointsToRectangles draws a rectangle at each point of its input.
        ProximityWizardsTests.SetHostLayers()
        Using w As New PointsToRectanglesWizard()
            ' The form is never shown, so the constructor fills the list. Of the host layers, only
            ' the point layer Wells is offered.
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

End Class
