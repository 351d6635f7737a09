Imports DataAccess

''' <summary>
''' The shortest path, travelling salesman, OD matrix, allocation and closest facility
''' wizards in the program: their rows, the layers they offer, the network file they pick, their
''' checks, and Finish ending in the licence refusal. Data: the layers of ProximityWizardsTests and a
''' network built from PolygonSmoothingAndNetworkBuilderWizardsTests' road shapefile.
''' </summary>
Public Class NetworkRoutingWizardsTests
    ''' <summary>
    ''' These shared fields are set in declaration order when the class is first used, so the
    ''' network is built only once for every test here.
    ''' </summary>
    Private Shared ReadOnly Wells As String = ProximityWizardsTests.Wells
    Private Shared ReadOnly Roads As String = ProximityWizardsTests.Roads
    Private Shared ReadOnly Net As String = MakeNetwork()

    Private Shared Function MakeNetwork() As String
        Dim path As String = IO.Path.Combine(Dir, "roads28.mdb")
        ' Any result other than 0 fails the assertion inside the type initializer. That surfaces
        ' as a TypeInitializationException, and every test in the class then fails.
        Assert.Equal(0, MiscConstants.CalculateNetworkCosts(PolygonSmoothingAndNetworkBuilderWizardsTests.RoadShapefile("roads28"), path, "dir", "", "", "cost", "cost"))
        Return path
    End Function

    ''' <summary>Clicks the button and closes the window it opens; returns that window's title.</summary>
    Private Shared Function OpenedWindow(ByVal owner As Form, ByVal button As Button) As String
        ' title stays Nothing if no modal form other than the owner opens while the button's click
        ' runs.
        Dim title As String = Nothing
        Using t As New Timer With {.Interval = 100}
            ' The tick runs on the UI thread inside the dialog's modal loop, which goes on
            ' dispatching timer messages while PerformClick is blocked in that dialog.
            AddHandler t.Tick, Sub()
                                   ' ToList takes a snapshot because closing a form changes
                                   ' Application.OpenForms during the loop.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f IsNot owner AndAlso f.Visible AndAlso f.Modal Then title = f.Text : f.Close()
                                   Next
                               End Sub
            t.Start()
            ' PerformClick returns only after the tick has closed the dialog. The timer is then
            ' disposed with the Using block.
            button.PerformClick()
        End Using
        Return title
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"AllocateOnNetworkWizard", "ClosestFacilityWizard", "ODMatrixWizard", "ShortestPathDijkstraWizard", "TravelingSalesmanWizard"},
                     OpenRows(Function(m) m.bndNetwork, {"Allocate On Network", "Closest Facility", "OD Matrix", "Shortest Path Dijkstra", "Traveling Salesman"}))
    End Sub

    <Fact>
    Public Sub ShortestPathTakesPointStopsAndBarriers()
        ' ShortestPath accepts only point layers for the stops and the barriers.
        ProximityWizardsTests.SetHostLayers()
        Using w As New ShortestPathDijkstraWizard()
            w.Show()
            ' Both the stop list and the barrier list offer only Wells. Roads and Parcels are left
            ' out here.
            Assert.Equal({Wells}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Wells}, w.cmbBarrier.Items.Cast(Of String)())
            w.txtInputNetwork.Text = Net
            w.cmbLay.Text = Wells
            ' The OD matrix wizard shows this same message at the same stage, before a tolerance
            ' is typed.
            Assert.Equal("82371", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            w.cmbBarrier.Text = Wells
            Assert.Equal("59400", w.cmbBarrierDirection.Text)
            w.txtResult.Text = IO.Path.Combine(Dir, "path28.shp")
            ' Finish ends in the same text as the OD matrix, closest facility and allocation
            ' wizards below.
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub AllocationOpensItsNetworkPickerAndTakesPointBarriers()
        ProximityWizardsTests.SetHostLayers()
        Using w As New AllocateOnNetworkWizard()
            w.Show()
            ' Unlike the shortest path wizard, allocation offers the line layer as input and keeps
            ' points for the barriers.
            Assert.Equal({Roads}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Wells}, w.cmbBarrier.Items.Cast(Of String)())
            ' The network picker opens (its filter was not one a file dialog accepts).
            Assert.Equal("Select Networks Dataset", OpenedWindow(w, w.cmdInputNetwork))
            w.txtInputNetwork.Text = Net
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "fac28.shp")
            w.cmbRefLay.Text = Roads
            ' A tolerance of zero is refused even though the facility count is valid.
            w.txtSnapTol.Text = "0"
            w.txtNumFac.Text = "1"
            Assert.Equal("Snapping tolerance must be a positive number", w.labMessage.Text)
            w.txtSnapTol.Text = "1"
            ' With the tolerance fixed, a count of zero is what the message reports.
            w.txtNumFac.Text = "0"
            Assert.Equal("You need to have at least one facility allocated", w.labMessage.Text)
            w.txtNumFac.Text = "1"
            w.txtLinkResult.Text = IO.Path.Combine(Dir, "links28.shp")
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub SalesmanODMatrixAndClosestFacilityCheckAndFinish()
        ProximityWizardsTests.SetHostLayers()
        Using w As New TravelingSalesmanWizard()
            w.Show()
            Assert.Equal({Wells}, w.cmbBarrier.Items.Cast(Of String)())
            w.txtInputNetwork.Text = Net
            w.cmbOriginLay.Text = Wells
            w.cmbDestinationLay.Text = Wells
            ' Origin and destination are set but no output is given, so the message asks for the
            ' output layer.
            Assert.Equal("Insert an output layer.", w.labMessage.Text)
            ' Direction values are text ("<FT>" ...): every field is offered after the default entry.
            w.cmbBarrier.Text = Wells
            Assert.Equal({"integer", "name", "code"}, w.cmbBarrierDirection.Items.Cast(Of String)())
            w.txtResult.Text = IO.Path.Combine(Dir, "tsp28.shp")
            w.txtTolerance.Text = "1"
            ' The salesman wizard's Finish ends in a generic error text rather than the refusal
            ' the other network wizards share.
            Assert.Equal("An error in the process occurred, check the following notes.", Finish(w.cmdFinish))
        End Using
        Using w As New ODMatrixWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            ' Only the network is set, so the message already reports something missing.
            Assert.Equal("82139", w.labMessage.Text)
            w.cmbDestinationLay.Text = Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "od28.shp")
            w.cmbOriginLay.Text = Wells
            Assert.Equal("82371", w.labMessage.Text)
            w.txtTolerance.Text = "1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
        Using w As New ClosestFacilityWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            w.cmbDestinationLay.Text = Wells
            ' The result is a feature class path inside a file geodatabase folder, joined with a
            ' backslash.
            w.txtResult.Text = IO.Path.Combine(Dir, "cf28.gdb") & "\closest"
            w.txtTolerance.Text = "1"
            ' A facility count of zero keeps the message shown at the origin step. Raising the
            ' count to 1 lets Finish run.
            w.txtFacilities.Text = "0"
            w.cmbOriginLay.Text = Wells
            Assert.Equal("82487", w.labMessage.Text)
            w.txtFacilities.Text = "1"
            Assert.Equal("45502", Finish(w.cmdFinish))
        End Using
    End Sub

    <Fact>
    Public Sub FacilityCountsBeyondTheirRangeAreRefusedByTheChecks()
        Using w As New ClosestFacilityWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            w.cmbDestinationLay.Text = Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "cf28b.gdb") & "\closest"
            w.txtTolerance.Text = "1"
            w.cmbOriginLay.Text = Wells
            ' 99999999999 is past the Int32 maximum of 2147483647. It must give the same message
            ' as zero instead of throwing.
            w.txtFacilities.Text = "99999999999"
            Assert.Equal("82487", w.labMessage.Text)
        End Using
        Using w As New AllocateOnNetworkWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "fac28b.shp")
            w.cmbRefLay.Text = Roads
            w.txtSnapTol.Text = "1"
            ' 40000 is positive, yet it is refused with the at-least-one message.
            w.txtNumFac.Text = "40000"
            Assert.Equal("You need to have at least one facility allocated", w.labMessage.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SalesmanRechecksAPickedOrClearedOriginAndATypedBarrier()
        ProximityWizardsTests.SetHostLayers()
        Using w As New TravelingSalesmanWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            w.cmbDestinationLay.Text = Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "tsp28b.shp")
            w.txtTolerance.Text = "1"
            ' Destination, result and tolerance are all set, so only the missing origin is
            ' reported.
            Assert.Equal("Insert an origin layer.", w.labMessage.Text)
            ' The origin is set through SelectedItem, a list pick, and the checks must still run
            ' on it.
            w.cmbOriginLay.SelectedItem = Wells
            AssertRechecksTheBarrier(w.cmbBarrier, w.cmdFinish, w.labMessage, "Layer not mapped.")
            ' Clearing the typed origin must bring back the message and turn Finish off again.
            w.cmbOriginLay.Text = ""
            Assert.Equal("Insert an origin layer.", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AllocationRechecksAClearedSnappingToleranceAndATypedBarrier()
        Using w As New AllocateOnNetworkWizard()
            w.Show()
            w.txtInputNetwork.Text = Net
            w.cmbLay.Text = Roads
            w.txtResult.Text = IO.Path.Combine(Dir, "fac28c.shp")
            w.cmbRefLay.Text = Roads
            w.txtSnapTol.Text = "1"
            w.txtNumFac.Text = "1"
            Assert.True(w.cmdFinish.Enabled)
            ' An empty tolerance gets the same message as zero and turns Finish off.
            w.txtSnapTol.Text = ""
            Assert.Equal("Snapping tolerance must be a positive number", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
            w.txtSnapTol.Text = "1"
            AssertRechecksTheBarrier(w.cmbBarrier, w.cmdFinish, w.labMessage, "Barrier layer does not exist")
        End Using
    End Sub

    <Fact>
    Public Sub ClosestFacilityODMatrixShortestPathAndUnreachableLinksRecheckATypedOrClearedBarrier()
        ' Each form is filled until Finish is enabled; typing a barrier that does not exist must
        ' then disable Finish, and clearing the barrier must enable it again.
        Dim cf As New ClosestFacilityWizard()
        ' The forms are created outside Using so that all four stay open together. Finally
        ' disposes each one even when an assertion fails.
        Dim od As New ODMatrixWizard()
        Dim sp As New ShortestPathDijkstraWizard()
        Dim ul As New UnreachableLinksWizard()
        Try
            For Each w As Form In {cf, od, sp, ul}
                w.Show()
            Next
            cf.txtInputNetwork.Text = Net
            cf.cmbDestinationLay.Text = Wells
            cf.txtResult.Text = IO.Path.Combine(Dir, "cf28c.gdb") & "\closest"
            cf.txtFacilities.Text = "1"
            cf.txtTolerance.Text = "1"
            cf.cmbOriginLay.Text = Wells
            od.txtInputNetwork.Text = Net
            od.cmbOriginLay.Text = Wells
            od.cmbDestinationLay.Text = Wells
            od.txtResult.Text = IO.Path.Combine(Dir, "od28c.shp")
            od.txtTolerance.Text = "1"
            sp.txtInputNetwork.Text = Net
            sp.cmbLay.Text = Wells
            sp.txtTolerance.Text = "1"
            ul.txtInputNetwork.Text = Net
            ul.cmbLay.Text = Wells
            ' Unreachable links gets a tolerance of 0, unlike the other three forms.
            ul.txtTolerance.Text = "0"
            ' Each tuple pairs a form's barrier combo with its Finish button and message label, so
            ' one loop runs the same check on all four.
            For Each f In {Tuple.Create(cf.cmbBarrier, cf.cmdFinish, cf.labMessage), Tuple.Create(od.cmbBarrier, od.cmdFinish, od.labMessage),
                           Tuple.Create(sp.cmbBarrier, sp.cmdFinish, sp.labMessage), Tuple.Create(ul.cmbBarrier, ul.cmdFinish, ul.labMessage)}
                AssertRechecksTheBarrier(f.Item1, f.Item2, f.Item3, "80681")
                ' After the barrier check, the message label must be empty.
                Assert.Equal("", f.Item3.Text)
            Next
        Finally
            For Each w As Form In {cf, od, sp, ul}
                w.Dispose()
            Next
        End Try
    End Sub
End Class
