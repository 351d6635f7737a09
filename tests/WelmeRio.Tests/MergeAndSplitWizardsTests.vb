''' <summary>
''' The transfer, merge, split, batch erase/clip, symmetrical difference and advanced merge
''' wizards in the program: their rows, the rules they build for the engine, their checks, and Finish
''' ending in the licence refusal. Data: the point, line and polygon layers of ProximityWizardsTests.
''' </summary>
Public Class MergeAndSplitWizardsTests

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"AdvancedMergeWizard", "BatchClipWizard", "BatchEraseWizard", "MergeMultiWizard", "SplitByAttributesWizard", "SplitByLocationWizard", "SymmetricalDifferenceWizard"},
                     OpenRows(Function(m) m.bndGeoproc, {"Advanced Merge", "Batch Clip", "Batch Erase", "Merge Multi", "Split By Attributes", "Split By Location", "Symmetrical Difference"}))
        Assert.Equal({"TransferPolygonAttributesWizard"}, OpenRows(Function(m) m.bndFields, {"Transfer Polygon Attributes"}))
    End Sub

    <Fact>
    Public Sub TransferRulesDefaultByFieldTypeToTheEnginesRuleWords()
        ' A stale result path is planted first so that the last assertion can show the failed
        ' Finish emptied it rather than leaving the earlier value behind.
        App.ResultStore.ResultPath = "earlier"
        Using w As New TransferPolygonAttributesWizard()
            w.Show()
            ' With only the input layer chosen, the wizard asks for the result layer before
            ' anything else.
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            Assert.Equal("Select the result layer", w.labMessage.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "transfer13.shp")
            w.cmbRefLay.Text = ProximityWizardsTests.Parcels
            ' Each pick from the field list adds one grid row whose second cell holds the rule
            ' word the wizard chose for that field, so two picks give two rows in pick order.
            w.cmbDisFields.SelectedItem = "name"
            w.cmbDisFields.SelectedItem = "code"
            ' Rows are read back as field=rule, so a wrong default or a wrong order fails with the
            ' exact pair shown.
            Assert.Equal({"name=NullNot", "code=ValueEqual"},
                         w.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Attributes were not transferred; the log holds the reason.", Finish(w.cmdFinish))
        End Using
        ' This is checked after the wizard is disposed: the failed run has emptied the result path
        ' that was set to "earlier".
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub

    <Fact>
    Public Sub MergeLayersMustHaveTheBaseLayersGeometry()
        Using w As New MergeMultiWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.lst2.Items.Add(ProximityWizardsTests.Roads)
            w.txtResult.Text = IO.Path.Combine(Dir, "merged13.shp")
            ' The base layer holds polygons and Roads holds lines, so the message names the
            ' mismatched layer after a carriage return.
            Assert.Equal("Тип объединяющего не соответствует базовому слою:" & vbCr & ProximityWizardsTests.Roads, w.labMessage.Text)
            ' Swapping the list entry for the polygon layer leaves every entry matching the base
            ' layer. A new result path is typed afterwards, and with it the checks enable Finish.
            w.lst2.Items(0) = ProximityWizardsTests.Parcels
            w.txtResult.Text = IO.Path.Combine(Dir, "merged13b.shp")
            Assert.True(w.cmdFinish.Enabled)
            ' The batch tools ask for the extension licence first; this install has none.
            Assert.Equal("Задача прервана", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub BatchToolsRefuseWithoutTheExtensionLicence()
        ' After SetHostLayers the batch erase list opens already holding the host's line and
        ' polygon layers, in the order asserted next.
        ProximityWizardsTests.SetHostLayers()
        Using w As New BatchEraseWizard()
            w.Show()
            Assert.Equal({ProximityWizardsTests.Roads, ProximityWizardsTests.Parcels}, w.lst2.Items.Cast(Of String)())
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            ' The batch tools take the output folder itself as the result, not a single file path.
            w.txtResult.Text = Dir
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("The extension licence is missing: this install is unregistered.", Finish(w.cmdFinish))
        End Using
        Using w As New BatchClipWizard()
            w.Show()
            w.lst2.Items.Add(ProximityWizardsTests.Roads)
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = Dir
            Assert.True(w.cmdFinish.Enabled)
            ' Batch clip reports its refusal with a different message from batch erase.
            Assert.Equal("60986", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub BatchListsMoveTheSelectedCopyOfALayerAddedTwice()
        ' Each layer is listed twice. A move that finds its entry by text instead of by the
        ' selected index would shift the wrong copy.
        Dim r As String = ProximityWizardsTests.Roads, p As String = ProximityWizardsTests.Parcels
        Using w As New BatchEraseWizard()
            w.Show()
            ' The list is cleared first because Show may already have filled it with host layers,
            ' as the previous test shows.
            w.lst2.Items.Clear()
            w.lst2.Items.AddRange({r, p, r, p})
            AssertMovesTheSelectedCopy(w.lst2, w.cmd4, w.cmd3, {r, p, r, p})
        End Using
        Using w As New BatchClipWizard()
            w.Show()
            w.lst2.Items.Clear()
            w.lst2.Items.AddRange({r, p, r, p})
            AssertMovesTheSelectedCopy(w.lst2, w.cmd4, w.cmd3, {r, p, r, p})
        End Using
    End Sub

    <Fact>
    Public Sub SplitByAttributesRechecksAFieldPickedFromTheList()
        Using w As New SplitByAttributesWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = Dir
            ' The input layer and the output folder are set, yet no split field has been picked,
            ' so the message still holds a complaint.
            Assert.Equal("87370", w.labMessage.Text)
            ' Mono raises no TextChanged for a pick from a drop-down list.
            w.cmbDisFields.SelectedItem = "name"
            ' Finish turns on only because the pick ran the checks again.
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MergeListMovesTheSelectedCopyOfALayerListedTwice()
        Dim p As String = ProximityWizardsTests.Parcels, r As String = ProximityWizardsTests.Roads
        Using w As New MergeMultiWizard()
            w.Show()
            w.lst2.Items.AddRange({p, r, p})
            ' The list is p, r, p and the third entry is selected. Moving it up must swap it with
            ' r, giving p, p, r. Moving the first p instead would leave the list unchanged.
            w.lst2.SelectedIndex = 2
            w.cmd3.PerformClick()
            Assert.Equal({p, p, r}, w.lst2.Items.Cast(Of String)())
            w.lst2.Items.Clear()
            w.lst2.Items.AddRange({p, r, p, r})
            ' The list is p, r, p, r and the third entry is selected. Moving it down swaps it with
            ' the last r, giving p, r, r, p.
            w.lst2.SelectedIndex = 2
            w.cmd4.PerformClick()
            Assert.Equal({p, r, r, p}, w.lst2.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub MoveDownWithNoEntrySelectedMovesNothing()
        ' A list emptied while an entry is selected keeps its move buttons on, and entries added then
        ' come unselected. Dissolve and merge empty the list on a new layer (Items.Clear raises no
        ' SelectedIndexChanged). The others empty it by Delete, which on .NET Framework leaves the same
        ' state (its event comes with the list already empty); Mono raises it sooner, so Items.Clear
        ' stands in for that Delete here.
        Dim p As String = ProximityWizardsTests.Parcels, r As String = ProximityWizardsTests.Roads
        ' check fills the list, selects the first entry, empties the list by the given action and
        ' fills it again, which leaves nothing selected while the move buttons stay on.
        Dim check = Sub(list As ListBox, down As Button, up As Button, fill As Action, empty As Action)
                        fill()
                        list.SelectedIndex = 0
                        empty()
                        fill()
                        Dim listed = list.Items.Cast(Of String)().ToArray()
                        Assert.Equal(-1, list.SelectedIndex)
                        Assert.True(down.Enabled)
                        ' With SelectedIndex at -1, a down click and then an up click must leave
                        ' the list exactly as snapshotted in listed.
                        down.PerformClick()
                        up.PerformClick()
                        Assert.Equal(listed, list.Items.Cast(Of String)())
                    End Sub
        Using w As New DissolvePolygonsWizard()
            w.Show()
            w.cmbLay.Text = p
            ' For dissolve, picking two fields fills the list, and choosing the other layer
            ' empties it.
            check(w.lst2, w.cmd4, w.cmd3, Sub()
                                              w.cmbDisFields.SelectedItem = "name"
                                              w.cmbDisFields.SelectedItem = "code"
                                          End Sub, Sub() w.cmbLay.Text = r)
        End Using
        Using w As New MergeMultiWizard()
            w.Show()
            w.cmbLay.Text = p
            check(w.lst2, w.cmd4, w.cmd3, Sub() w.lst2.Items.AddRange({p, r}), Sub() w.cmbLay.Text = r)
        End Using
        Using w As New BatchClipWizard()
            w.Show()
            check(w.lst2, w.cmd4, w.cmd3, Sub() w.lst2.Items.AddRange({r, p}), AddressOf w.lst2.Items.Clear)
        End Using
        Using w As New BatchEraseWizard()
            w.Show()
            check(w.lst2, w.cmd4, w.cmd3, Sub() w.lst2.Items.AddRange({r, p}), AddressOf w.lst2.Items.Clear)
        End Using
        Using w As New ExportToPostgreSQLPostGIS()
            w.Show()
            check(w.lst2, w.cmd4, w.cmd3, Sub() w.lst2.Items.AddRange({r, p}), AddressOf w.lst2.Items.Clear)
        End Using
        Using w As New BufferPolylinesWizard()
            w.Show()
            ' Dissolve is turned on before the layer is chosen, so picking fields fills the
            ' dissolve list.
            w.chkDissolve.Checked = True
            w.cmbLay.Text = r
            check(w.lst2, w.cmd4, w.cmd3, Sub()
                                              w.cmbDisFields.SelectedItem = "name"
                                              w.cmbDisFields.SelectedItem = "code"
                                          End Sub, AddressOf w.lst2.Items.Clear)
        End Using
        Using w As New BufferWizard()
            w.Show()
            w.chkDissolve.Checked = True
            w.cmbLay.Text = p
            ' BufferWizard exposes its list and move buttons under other names, but it goes
            ' through the same check.
            check(w.DissolveList, w.MoveDownButton, w.MoveUpButton, Sub()
                                                                        w.cmbDisFields.SelectedItem = "name"
                                                                        w.cmbDisFields.SelectedItem = "width"
                                                                    End Sub, AddressOf w.DissolveList.Items.Clear)
        End Using
    End Sub
End Class
