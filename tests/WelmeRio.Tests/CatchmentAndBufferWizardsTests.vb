''' <summary>
''' The wizards of CYVOVOOutRun.23 (catchments, service area, outer boundaries, buffers
''' without overlaps, k-means clusters) in the program: their rows, the layers they offer, their
''' checks, and Finish reaching each entry point, which answers as an unregistered install.
''' Data: the layers of ProximityWizardsTests and the network files of StreamNetworkWizardsTests.
''' </summary>
Public Class CatchmentAndBufferWizardsTests

    ''' <summary>
    ''' Builds an output shapefile path in the shared test folder, e.g. Out("catch") gives
    ''' Dir\catch30.shp. The 30 suffix differs from the 16, 19, 10 and 25 that the other classes
    ''' here add to their file names, so their outputs in that folder stay apart.
    ''' </summary>
    Private Shared Function Out(ByVal sName As String) As String
        Return IO.Path.Combine(Dir, sName & "30.shp")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' The captions listed for the network band are compared by position with the expected
        ' wizard names, so the two lists must change together when a row is added or renamed.
        Assert.Equal({"DelineateWatershedWizard", "ServiceAreaWizard"}, OpenRows(Function(m) m.bndNetwork, {"Delineate Watershed", "Service Area"}))
        Assert.Equal({"PolygonOuterBoundariesWizard"}, OpenRows(Function(m) m.bndPolygons, {"Polygon Outer Boundaries"}))
        Assert.Equal({"BufferPointsNoOverlapsWizard", "BufferPolygonsNoOverlapsWizard", "BufferPolylinesNoOverlapsWizard"},
                     OpenRows(Function(m) m.bndGeoproc, {"Buffer Points No Overlaps", "Buffer Polygons No Overlaps", "Buffer Polylines No Overlaps"}))
        Assert.Equal({"CreateClustersKMeans"}, OpenRows(Function(m) m.bndPoints, {"Create Clusters K Means"}))
    End Sub

    <Fact>
    Public Sub PointBuffersAndCatchmentBarriersArePointLayers()
        ' Their entries read points only.
        ProximityWizardsTests.SetHostLayers()
        ' SetHostLayers puts the shared layers on the host before the wizards are built. Of those
        ' layers only Wells holds points, so it is the single entry that both combo lists keep.
        Using w As New BufferPointsNoOverlapsWizard()
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
        End Using
        Using w As New DelineateWatershedWizard()
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbBarrier.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub CatchmentsNeedBothOutputsAndAnExistingBarrier()
        Using w As New DelineateWatershedWizard()
            w.Show()
            ' With nothing else filled in, the output path is the first check that fails, so its
            ' message is the one shown.
            w.txtInputNetwork.Text = StreamNetworkWizardsTests.Streams
            Assert.Equal("You must specify an output path", w.labMessage.Text)
            w.txtResult.Text = Out("catch")
            ' The barrier is a file that does not exist. Its message only shows once both output
            ' paths are given.
            w.cmbBarrier.Text = IO.Path.Combine(Dir, "none.shp")
            ' The leading space makes the text differ from before, so TextChanged fires and the
            ' checks run again with the result path now set. Setting the same text again would
            ' raise no event.
            w.txtInputNetwork.Text = " " & StreamNetworkWizardsTests.Streams
            Assert.Equal("You must specify an output streams network path", w.labMessage.Text)
            w.txtOutSinks.Text = Out("outlets")
            ' Dropping the space reruns the checks once more. With both outputs given, the missing
            ' barrier file is the only failing check left.
            w.txtInputNetwork.Text = StreamNetworkWizardsTests.Streams
            Assert.Equal("You must specify a valid barrier Me", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BufferDistancesAndClusterCountsMustBeAboveZeroAndIdFieldsPickedFromTheListRecheck()
        ' Mono raises no TextChanged for a pick from a drop-down list.
        Using w As New BufferPolygonsNoOverlapsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Parcels
            w.txtResult.Text = Out("bufpg")
            ' A zero distance is refused with message 74796.
            w.txtBufferDist.Text = "0"
            Assert.Equal("74796", w.labMessage.Text)
            ' At 2 the distance passes, but a different message keeps Finish off until an ID field
            ' is picked.
            w.txtBufferDist.Text = "2"
            Assert.Equal("75209", w.labMessage.Text)
            ' Setting SelectedItem changes no text the test typed, so Finish turning on here shows
            ' that the pick itself reran the checks.
            w.cmbPgIDField.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New BufferPolylinesNoOverlapsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = Out("bufpl")
            w.txtBufferDist.Text = "-1"
            Assert.Equal("Buffer distance and be greater than ZERO!", w.labMessage.Text)
            w.txtBufferDist.Text = "2"
            Assert.Equal("Selecting a Parent ID Field is required", w.labMessage.Text)
            w.cmbPgIDField.SelectedItem = "code"
            Assert.True(w.cmdFinish.Enabled)
        End Using
        Using w As New CreateClustersKMeans()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = Out("kmeans")
            ' Zero and a fraction are refused with the same message, so the count has to be a
            ' whole number above zero; 3 then passes.
            For Each count In {"0", "1.5"}
                w.txtTolerance.Text = count
                Assert.Equal("49046", w.labMessage.Text)
            Next
            w.txtTolerance.Text = "3"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PolylineBuffersWithADistanceFieldAndNoFixedDistanceReachTheEngine()
        Using w As New BufferPolylinesNoOverlapsWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Roads
            w.txtResult.Text = Out("bufplf")
            ' A distance field picked from the list lets the fixed distance box stay empty. Finish
            ' is on, and the run gets as far as the engine, which answers that the output was not
            ' created.
            w.cmbBufferField.SelectedItem = "code"
            w.cmbPgIDField.SelectedItem = "code"
            w.txtBufferDist.Text = ""
            Assert.True(w.cmdFinish.Enabled)
            Assert.Equal("Failed to create output", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub FinishReachesEachEntryPointWhichRefusesTheUnregisteredInstall()
        ' Each entry logs its refusal (36796) under its own name (SDNDelineateCatchment 71946,
        ' ServiceArea 72028, PolygonOuterBoundaries 2595, BufferPolygonsNoOverlaps 72127,
        ' BufferPolylinesNoOverlaps 72259, BufferPointsNoOverlaps 72389, ClusterPointsKMeans 72523).
        Dim shown As New List(Of String)
        ' Logged runs the seven wizards in its block and hands back log text. The refusal lines in
        ' that text are checked below against the order in which the wizards were finished.
        Dim log As String = PointAndLineConversionWizardsTests.Logged(
            Sub()
                Using w As New DelineateWatershedWizard()
                    w.Show()
                    w.txtResult.Text = Out("catch")
                    w.txtOutSinks.Text = Out("outlets")
                    w.txtInputNetwork.Text = StreamNetworkWizardsTests.Streams
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New ServiceAreaWizard()
                    w.Show()
                    w.txtInputNetwork.Text = StreamNetworkWizardsTests.RoadNet
                    w.cmbLay.Text = ProximityWizardsTests.Wells
                    w.txtTolerance.Text = "2"
                    w.txtResult.Text = Out("service")
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New PolygonOuterBoundariesWizard()
                    w.Show()
                    w.LayerCombo.Text = ProximityWizardsTests.Parcels
                    w.txtResult.Text = Out("outer")
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New BufferPolygonsNoOverlapsWizard()
                    w.Show()
                    w.cmbLay.Text = ProximityWizardsTests.Parcels
                    w.txtResult.Text = Out("bufpg")
                    w.txtBufferDist.Text = "2"
                    w.cmbPgIDField.SelectedItem = "code"
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New BufferPolylinesNoOverlapsWizard()
                    w.Show()
                    w.cmbLay.Text = ProximityWizardsTests.Roads
                    w.txtResult.Text = Out("bufpl")
                    w.txtBufferDist.Text = "2"
                    w.cmbPgIDField.SelectedItem = "code"
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New BufferPointsNoOverlapsWizard()
                    w.Show()
                    w.cmbLay.Text = ProximityWizardsTests.Wells
                    w.txtResult.Text = Out("bufpt")
                    w.txtBufferDist.Text = "2"
                    shown.Add(Finish(w.cmdFinish))
                End Using
                Using w As New CreateClustersKMeans()
                    w.Show()
                    w.cmbLay.Text = ProximityWizardsTests.Wells
                    w.txtResult.Text = Out("kmeans")
                    w.txtTolerance.Text = "3"
                    shown.Add(Finish(w.cmdFinish))
                End Using
            End Sub)
        ' There is one message per Finish, in run order. The service area, polygon buffer and
        ' k-means wizards all show 45502, while the others show their own failure text.
        Assert.Equal({"The process has failed", "45502", "Find Outer Boundaries of Polygons Failed!", "45502", "Failed to create output",
                      "Function not completed.  Process error", "45502"}, shown)
        ' Keeps the lines that start with the refusal entry 36796 and takes the field after the
        ' first double space, which is the entry that refused. For example, a line "36796  71946
        ' ..." yields "71946".
        Dim refusedBy = log.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("36796")).Select(Function(l) l.Split({"  "}, StringSplitOptions.None)(1))
        ' Seven names in Finish order show that each wizard reached its own entry exactly once.
        Assert.Equal({"71946", "72028", "2595", "72127", "72259", "72389", "72523"}, refusedBy)
    End Sub

    <Fact>
    Public Sub ServiceAreaRechecksATypedOrClearedBarrier()
        Using w As New ServiceAreaWizard()
            w.Show()
            w.txtInputNetwork.Text = StreamNetworkWizardsTests.RoadNet
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "2"
            w.txtResult.Text = Out("service")
            ' Every other input is made valid first, so only the barrier box decides the message
            ' 80681 and the Finish state that the helper checks.
            AssertRechecksTheBarrier(w.cmbBarrier, w.cmdFinish, w.labMessage, "80681")
        End Using
    End Sub

End Class
