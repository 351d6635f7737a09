Imports OSGeo

''' <summary>
''' The flip by Z, generalize, smoothing, clean polylines and ZM to plain wizards in the
''' program: their rows, their checks, and Finish ending in the licence refusal. Data: the layers of
''' PolylineSplitAndSnapWizardsTests.
''' </summary>
Public Class PolylineSmoothingWizardsTests

    ''' <summary>
    ''' Each expected wizard type name lines up by position with the row name given in the same
    ''' place, so a new row needs its type name added at the matching index in the same order.
    ''' </summary>
    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"CleanPolylineWizard", "FlipPolylineZWizard", "GeneralizeWizard", "SmoothPolylinesWizard"},
                     OpenRows(Function(m) m.bndPolylines, {"Clean Polyline", "Flip Polyline Z", "Generalize", "Smooth Polylines"}))
        Assert.Equal({"ZMToPlainWizard"}, OpenRows(Function(m) m.bndConvert, {"ZM To Plain"}))
    End Sub

    <Fact>
    Public Sub FlipByZTakesOnlyMapInfoTables()
        ' The one feature is a 3D line climbing from Z 1 to Z 5, written to a .tab table so the
        ' wizard has an input of the kind it accepts, unlike the GeoPackage lines layer.
        Dim tab As String = AddLayer("flipz22.tab", "flipz22", OGR.wkbGeometryType.wkbLineString, 0, "", "LINESTRING (0 0 1,10 0 5)")
        ' Seeding a non-empty value lets the last assertion prove that Finish cleared the result
        ' path, rather than it having been empty from the start.
        App.ResultStore.ResultPath = "earlier"
        Using w As New FlipPolylineZWizard()
            w.Show()
            w.cmbLay.Text = PolylineSplitAndSnapWizardsTests.Lines
            ' The GeoPackage layer draws this message, while the .tab table set next moves the
            ' check on to the missing output.
            Assert.Equal("wexCurImage0_0eMW40", w.labMessage.Text)
            w.cmbLay.Text = tab
            Assert.Equal("msgSaveFileError", w.labMessage.Text)
            ' Setting an output is the last input the check needs, so Finish becomes enabled.
            w.txtResult.Text = IO.Path.Combine(Dir, "flipz22out.tab")
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("msgOperNotCompleted", Finish(w.cmdFinish))
        End Using
        ' Finish cleared the seeded result path even though the operation did not complete.
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub GeneralizeAndSmoothingAskForPositiveTolerances()
        Using w As New GeneralizeWizard()
            w.Show()
            w.cmbLay.Text = PolylineSplitAndSnapWizardsTests.Lines
            w.txtResult.Text = IO.Path.Combine(Dir, "gen22.shp")
            ' Zero is refused, and a tolerance of 1 clears the message so Finish can run.
            w.txtTolerance.Text = "0"
            Assert.Equal("Input positive value for tolerance", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New SmoothPolylinesWizard()
            w.Show()
            w.cmbLay.Text = PolylineSplitAndSnapWizardsTests.Lines
            w.txtResult.Text = IO.Path.Combine(Dir, "smooth22.shp")
            Assert.True(w.cmdFinish.Enabled)
            ' Ticking densify with an empty density box raises its own message, so both option
            ' boxes are filled in turn before Finish.
            w.chkDensify.Checked = True
            Assert.Equal("95924", w.labMessage.Text)
            w.txtDensify.Text = "2"
            w.chkGeneralize.Checked = True
            ' A zero generalize tolerance is refused just as zero is in the generalize wizard
            ' above.
            w.txtGeneralize.Text = "0"
            Assert.Equal("96144", w.labMessage.Text)
            w.txtGeneralize.Text = "0.5"
            ' Choosing this option fills the second parameter with 10, which the next assertion
            ' pins down.
            w.opT.PerformClick()
            Assert.Equal("10", w.cmbPar2.Text)
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub CleanPolylinesProposesTheLayersToleranceAndZMToPlainFinishes()
        Using w As New CleanPolylineWizard()
            w.Show()
            w.cmbLay.Text = PolylineSplitAndSnapWizardsTests.Lines
            ' The layer's default: the longer extent side (30) / 10000.
            Assert.Equal(0.003, CDbl(w.txtTolerance.Text), 9)
            ' The fields come back in the order the layer was created: len, code, name, fr, to.
            Assert.Equal({"len", "code", "name", "fr", "to"}, w.cmbFields.Items.Cast(Of String)())
            w.txtResult.Text = IO.Path.Combine(Dir, "clean22.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New ZMToPlainWizard()
            w.Show()
            w.cmbLay.Text = PolylineSplitAndSnapWizardsTests.Lines
            ' The lines layer alone leaves this message until the output is set.
            Assert.Equal("45796", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "plain22.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub
End Class
