''' <summary>
''' The network wizards of CYVOVOOutRun.22 (unreachable links; on stream networks sinks,
''' sources, loops, traverse, classify) in the program: their rows, the layers they offer, their
''' checks, and Finish reaching each entry point, which answers as an unregistered install.
''' Data: the layers of ProximityWizardsTests, a road network built by the road network builder's worker and
''' a stream network written to the same network file (no builder makes stream networks).
''' </summary>
Public Class StreamNetworkWizardsTests
    ' Links (0 10)-(1 1)-(5 0) pointing downstream; the wells point lies at (1 1).
    Friend Shared ReadOnly Streams As String = StreamNet("0 10,1 1", "1 1,5 0")
    ''' <summary>
    ''' Built once for the class from the road shapefile; the test below needs a road network.
    ''' </summary>
    Friend Shared ReadOnly RoadNet As String = RoadNetwork()

    Private Shared Function RoadNetwork() As String
        Dim path As String = IO.Path.Combine(Dir, "roads29.mdb")
        ' CalculateNetworkCosts must return 0, otherwise the network file is not trusted and every
        ' test touching RoadNet fails here.
        Assert.Equal(0, DataAccess.MiscConstants.CalculateNetworkCosts(PolygonSmoothingAndNetworkBuilderWizardsTests.RoadShapefile("roads29"), path, "dir", "", "", "cost", "cost"))
        Return path
    End Function

    ''' <summary>
    ''' Each link string is "x y,x y,...": points are split on commas, and coordinates on the space
    ''' are read with Val.
    ''' </summary>
    Private Shared Function StreamNet(ByVal ParamArray links() As String) As String
        Dim n As New GalneVio.Network(New GalneVio.NetworkParams With {.NetworkType = GalneVio.NetworkType.SDN})
        For i As Integer = 0 To links.Length - 1
            ' For "0 10,1 1" this gives the points (0,10) and (1,1), with 0 10 as the first point
            ' and 1 1 as the last.
            Dim pts() As GalneVio.PointD = links(i).Split(","c).Select(Function(p) New GalneVio.PointD(Val(p.Split(" "c)(0)), Val(p.Split(" "c)(1)))).ToArray()
            ' The polyline takes the link's index as its id, so the two links get ids 0 and 1.
            Dim pl As New GalneVio.Polyline(pts, i)
            ' The edge runs from the first point to the last, takes the polyline's length as its
            ' cost, and carries the polyline as its shape.
            n.AddEdge(n.AddVertex(New GalneVio.NetworkVertex(pts(0))), n.AddVertex(New GalneVio.NetworkVertex(pts(pts.Length - 1))), pl.GetLength(), False, pl)
        Next
        ' The folder is created here because this initialiser may run before anything else has
        ' made Dir.
        IO.Directory.CreateDirectory(Dir)
        Dim sFile As String = IO.Path.Combine(Dir, "streams29.mdb")
        GalneVio.NetworkStore.WriteNetwork(n, sFile)
        Return sFile
    End Function

    ''' <summary>
    ''' Appends 29 and .shp, so "sinks" becomes sinks29.shp in Dir.
    ''' </summary>
    Private Shared Function Out(ByVal sName As String) As String
        Return IO.Path.Combine(Dir, sName & "29.shp")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"CheckForLoopsWizard", "ClassifyStreamWizard", "FindSinksWizard", "FindSourcesWizard", "TraverseNetworkWizard", "UnreachableLinksWizard"},
                     OpenRows(Function(m) m.bndNetwork, {"Check For Loops", "Classify Stream", "Find Sinks", "Find Sources", "Traverse Network", "Unreachable Links"}))
    End Sub

    <Fact>
    Public Sub StartPointsAndBarriersArePointLayers()
        ' The entries read the start points and the barriers as point layers only.
        ProximityWizardsTests.SetHostLayers()
        Using w As New UnreachableLinksWizard()
            ' Of the host layers, only the wells point layer is offered as the start points.
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbBarrier.Items.Cast(Of String)())
        End Using
        Using w As New TraverseNetworkWizard()
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({ProximityWizardsTests.Wells}, w.cmbBarrier.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableLinksAndTraverseAskForNetworkPointsANumberAndAnExistingBarrier()
        Using w As New UnreachableLinksWizard()
            w.Show()
            w.txtTolerance.Text = "1"
            ' The checks run network first, then points, then tolerance, then barrier; each step
            ' below clears one message and shows the next.
            Assert.Equal("80636", w.labMessage.Text)
            w.txtInputNetwork.Text = RoadNet
            Assert.Equal("84632", w.labMessage.Text)
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("45737", w.labMessage.Text)
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "x"
            Assert.Equal("82371", w.labMessage.Text)
            w.cmbBarrier.Text = IO.Path.Combine(Dir, "none.shp")
            w.txtTolerance.Text = "0"
            ' An existing barrier is required when one is typed, and the zero tolerance does not
            ' clear this message, so Finish stays off.
            Assert.Equal("80681", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
        Using w As New TraverseNetworkWizard()
            w.Show()
            w.txtInputNetwork.Text = Streams
            Assert.Equal("ERROR: endnodes layer not selected.", w.labMessage.Text)
            w.cmbLay.Text = ProximityWizardsTests.Wells
            Assert.Equal("ERROR: Tolerance is not a number", w.labMessage.Text)
            w.cmbBarrier.Text = IO.Path.Combine(Dir, "none.shp")
            w.txtTolerance.Text = "1"
            Assert.Equal("ERROR: barrier layer not exist.", w.labMessage.Text)
            ' An empty barrier is accepted, because the barrier is optional.
            w.cmbBarrier.Text = ""
            w.txtTolerance.Text = "2"
            Assert.True(w.cmdFinish.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FinishReachesEachEntryPointWhichRefusesTheUnregisteredInstall()
        ' Each entry logs its refusal (36796) under its own name (IdentifyUnreachableLinks 71287,
        ' SDNTraverseNetwork 71622, SDNFindSinks 71389, SDNFindSources 71504, SDNCheckForLoops 71558,
        ' SDNClassifyStreams 71785) once the network, its type and the points pass.
        Dim log As String = PointAndLineConversionWizardsTests.Logged(
            Sub()
                Using w As New UnreachableLinksWizard()
                    w.Show()
                    w.txtInputNetwork.Text = RoadNet
                    w.cmbLay.Text = ProximityWizardsTests.Wells
                    w.txtTolerance.Text = "2"
                    w.txtResult.Text = Out("unreach")
                    Assert.Equal("45502", Finish(w.cmdFinish))
                End Using
                Using w As New TraverseNetworkWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.cmbLay.Text = ProximityWizardsTests.Wells
                    w.txtTolerance.Text = "2"
                    w.txtResult.Text = Out("traverse")
                    Assert.Equal("45502", Finish(w.cmdFinish))
                End Using
                Using w As New FindSinksWizard()
                    w.Show()
                    ' A blank network path disables Finish.
                    w.txtInputNetwork.Text = " "
                    Assert.False(w.cmdFinish.Enabled)
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("sinks")
                    Assert.Equal("45502", Finish(w.cmdFinish))
                End Using
                Using w As New FindSourcesWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("sources")
                    ' Find Sources returns a different text from the others, yet its refusal is
                    ' still logged under its own name.
                    Assert.Equal("Проверьте правильность входных данных и повторите попытку запуска программы.", Finish(w.cmdFinish))
                End Using
                Using w As New CheckForLoopsWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("loops")
                    Assert.Equal("45502", Finish(w.cmdFinish))
                End Using
                Using w As New ClassifyStreamWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("classify")
                    Assert.Equal("45502", Finish(w.cmdFinish))
                End Using
            End Sub)
        ' The log is split into lines, and only those starting with the refusal code are kept. The
        ' field after the first double space names the entry, in the order the wizards ran.
        Dim refusedBy = log.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("36796")).Select(Function(l) l.Split({"  "}, StringSplitOptions.None)(1))
        Assert.Equal({"71287", "71622", "71389", "71504", "71558", "71785"}, refusedBy)
    End Sub

    <Fact>
    Public Sub TraverseRechecksATypedOrClearedBarrier()
        Using w As New TraverseNetworkWizard()
            w.Show()
            w.txtInputNetwork.Text = Streams
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtTolerance.Text = "1"
            ' The barrier check is rerun on typing and on clearing, using the same message this
            ' wizard gives for a missing barrier file.
            AssertRechecksTheBarrier(w.cmbBarrier, w.cmdFinish, w.labMessage, "ERROR: barrier layer not exist.")
        End Using
    End Sub

End Class
