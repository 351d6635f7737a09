''' <summary>
''' Issue 29: the network wizards of CYVOVOOutRun.22 (unreachable links; on stream networks sinks,
''' sources, loops, traverse, classify) in the program: their rows, the layers they offer, their
''' checks, and Finish reaching each entry point, which answers as an unregistered install.
''' Data: the layers of Wizards11Tests and a network file written as the network builders write it.
''' </summary>
Public Class Wizards29Tests
    Private Shared ReadOnly Dir As String = ProgramTests.Dir
    ' The engine's log (and its settings) in a folder of this run.
    Private Shared ReadOnly LogDir As String = NewLogDir()
    Private Shared ReadOnly LogFile As String = IO.Path.Combine(LogDir, "VelriVan.log")
    ' A stream network (links point downstream) and a road network through (1 1), where the wells point lies.
    Friend Shared ReadOnly Streams As String = NetFile(GalneVio.NetworkType.SDN, "0 10,1 1", "1 1,5 0")
    Friend Shared ReadOnly RoadNet As String = NetFile(GalneVio.NetworkType.Road, "0 1,1 1", "1 1,5 1")

    Private Shared Function NewLogDir() As String
        Dim path As String = IO.Path.Combine(Dir, "engine29")
        IO.Directory.CreateDirectory(path)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(path, "settings"))
        Return path
    End Function

    ''' <summary>What the engine logs while act runs (its temp folder set here again: other tests move it).</summary>
    Friend Shared Function Logged(ByVal act As Action) As String
        Call New AlneRix.CYVOVOOutRun(False).SetTempFolder(LogDir)
        Dim before As String = If(IO.File.Exists(LogFile), IO.File.ReadAllText(LogFile), "")
        act()
        Return IO.File.ReadAllText(LogFile).Substring(before.Length)
    End Function

    Private Shared Function NetFile(ByVal eType As GalneVio.NetworkType, ByVal ParamArray links() As String) As String
        IO.Directory.CreateDirectory(Dir)
        Dim n As New GalneVio.Network(New GalneVio.NetworkParams With {.NetworkType = eType})
        For i As Integer = 0 To links.Length - 1
            Dim pts() As GalneVio.PointD = links(i).Split(","c).Select(Function(p) New GalneVio.PointD(Val(p.Split(" "c)(0)), Val(p.Split(" "c)(1)))).ToArray()
            Dim pl As New GalneVio.Polyline(pts, i)
            n.AddEdge(n.AddVertex(New GalneVio.NetworkVertex(pts(0))), n.AddVertex(New GalneVio.NetworkVertex(pts(pts.Length - 1))), pl.GetLength(), eType = GalneVio.NetworkType.Road, pl)
        Next
        Dim sFile As String = IO.Path.Combine(Dir, eType.ToString() & "29.net")
        GalneVio.NetworkStore.WriteNetwork(n, sFile)
        Return sFile
    End Function

    Private Shared Function Out(ByVal sName As String) As String
        Return IO.Path.Combine(Dir, sName & "29.shp")
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        Assert.Equal({"CheckForLoopsWizard", "ClassifyStreamWizard", "FindSinksWizard", "FindSourcesWizard", "TraverseNetworkWizard", "UnreachableLinksWizard"},
                     Wizards11Tests.OpenRows(Function(m) m.bndNetwork, {"Check For Loops", "Classify Stream", "Find Sinks", "Find Sources", "Traverse Network", "Unreachable Links"}))
    End Sub

    <Fact>
    Public Sub StartPointsAndBarriersArePointLayers()
        ' The entries read the start points and the barriers as point layers only.
        Wizards11Tests.SetHostLayers()
        Using w As New UnreachableLinksWizard()
            Assert.Equal({Wizards11Tests.Wells}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Wizards11Tests.Wells}, w.cmbBarrier.Items.Cast(Of String)())
        End Using
        Using w As New TraverseNetworkWizard()
            Assert.Equal({Wizards11Tests.Wells}, w.cmbLay.Items.Cast(Of String)())
            Assert.Equal({Wizards11Tests.Wells}, w.cmbBarrier.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub UnreachableLinksAndTraverseAskForNetworkPointsANumberAndAnExistingBarrier()
        Using w As New UnreachableLinksWizard()
            w.Show()
            w.txtTolerance.Text = "1"
            Assert.Equal("80636", w.labMessage.Text)
            w.txtInputNetwork.Text = RoadNet
            Assert.Equal("84632", w.labMessage.Text)
            w.cmbLay.Text = IO.Path.Combine(Dir, "none.shp")
            Assert.Equal("45737", w.labMessage.Text)
            w.cmbLay.Text = Wizards11Tests.Wells
            w.txtTolerance.Text = "x"
            Assert.Equal("82371", w.labMessage.Text)
            w.cmbBarrier.Text = IO.Path.Combine(Dir, "none.shp")
            w.txtTolerance.Text = "0"
            Assert.Equal("80681", w.labMessage.Text)
            Assert.False(w.cmdFinish.Enabled)
        End Using
        Using w As New TraverseNetworkWizard()
            w.Show()
            w.txtInputNetwork.Text = Streams
            Assert.Equal("ERROR: endnodes layer not selected.", w.labMessage.Text)
            w.cmbLay.Text = Wizards11Tests.Wells
            Assert.Equal("ERROR: Tolerance is not a number", w.labMessage.Text)
            w.cmbBarrier.Text = IO.Path.Combine(Dir, "none.shp")
            w.txtTolerance.Text = "1"
            Assert.Equal("ERROR: barrier layer not exist.", w.labMessage.Text)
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
        Dim log As String = Logged(
            Sub()
                Using w As New UnreachableLinksWizard()
                    w.Show()
                    w.txtInputNetwork.Text = RoadNet
                    w.cmbLay.Text = Wizards11Tests.Wells
                    w.txtTolerance.Text = "2"
                    w.txtResult.Text = Out("unreach")
                    Assert.Equal("45502", Wizards11Tests.Finish(w.cmdFinish))
                End Using
                Using w As New TraverseNetworkWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.cmbLay.Text = Wizards11Tests.Wells
                    w.txtTolerance.Text = "2"
                    w.txtResult.Text = Out("traverse")
                    Assert.Equal("45502", Wizards11Tests.Finish(w.cmdFinish))
                End Using
                Using w As New FindSinksWizard()
                    w.Show()
                    w.txtInputNetwork.Text = " "
                    Assert.False(w.cmdFinish.Enabled)
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("sinks")
                    Assert.Equal("45502", Wizards11Tests.Finish(w.cmdFinish))
                End Using
                Using w As New FindSourcesWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("sources")
                    Assert.Equal("Проверьте правильность входных данных и повторите попытку запуска программы.", Wizards11Tests.Finish(w.cmdFinish))
                End Using
                Using w As New CheckForLoopsWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("loops")
                    Assert.Equal("45502", Wizards11Tests.Finish(w.cmdFinish))
                End Using
                Using w As New ClassifyStreamWizard()
                    w.Show()
                    w.txtInputNetwork.Text = Streams
                    w.txtResult.Text = Out("classify")
                    Assert.Equal("45502", Wizards11Tests.Finish(w.cmdFinish))
                End Using
            End Sub)
        Dim refusedBy = log.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("36796")).Select(Function(l) l.Split({"  "}, StringSplitOptions.None)(1))
        Assert.Equal({"71287", "71622", "71389", "71504", "71558", "71785"}, refusedBy)
    End Sub

End Class
