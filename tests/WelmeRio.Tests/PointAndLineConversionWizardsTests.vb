''' <summary>
''' The multipoint, polyline and point conversion wizards and Explode in the program: their
''' rows, their checks, and Finish reaching the entry point of its mode, which answers as an
''' unregistered install. Data: the layers of ProximityWizardsTests.
''' </summary>
Public Class PointAndLineConversionWizardsTests
    ' The engine's log (and its settings) in a folder of this run.
    Private Shared ReadOnly LogDir As String = IO.Path.Combine(Dir, "engine23")
    ''' <summary>
    ''' Logged returns only the text the engine appends to this file while one action runs.
    ''' </summary>
    Private Shared ReadOnly LogFile As String = IO.Path.Combine(LogDir, "VelriVan.log")

    ''' <summary>What the engine logs while act runs.</summary>
    Friend Shared Function Logged(ByVal act As Action) As String
        ' Other tests point the engine elsewhere, so it is pointed here for each action.
        IO.Directory.CreateDirectory(LogDir)
        ' Setting XDG_DATA_HOME under LogDir gives this run its own settings folder next to the
        ' log.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(LogDir, "settings"))
        Call New AlneRix.CYVOVOOutRun(False).SetTempFolder(LogDir)
        ' The length of the existing log is taken first, so the Substring after act returns only
        ' the new lines. With no log yet, before is empty and the whole file is returned.
        Dim before As String = If(IO.File.Exists(LogFile), IO.File.ReadAllText(LogFile), "")
        act()
        ' The file must exist after act; if the action logged nothing and the file was never
        ' created, ReadAllText throws.
        Return IO.File.ReadAllText(LogFile).Substring(before.Length)
    End Function

    <Fact>
    Public Sub RowsOpenTheirWizards()
        ' Three of the eight row labels open the same PointsToPolylinesZMWizard, one per points
        ' mode, so that type is expected three times.
        Assert.Equal({"ExplodeWizard", "MultipointToPointWizard", "MultipointToPolylineWizard", "PointsToPolylinesZMWizard",
                      "PointsToPolylinesZMWizard", "PointsToPolylinesZMWizard", "PolylinesToPointsWizard", "PolylineToMultipointWizard"},
                     OpenRows(Function(m) m.bndConvert, {"Explode", "Multipoint To Point", "Multipoint To Polyline",
                        "Points To Polylines ZM - Points To Polylines", "Points To Polylines ZM - Points To Polygons",
                        "Points To Polylines ZM - Points To Multipoints", "Polyline To Multipoint", "Polylines To Points"}))
    End Sub

    <Fact>
    Public Sub EachPointsModeAsksForAnIdAndFinishReachesTheEntryOfItsMode()
        ' Each mode runs in its own Logged call, so each log slice holds only what that mode's
        ' Finish wrote.
        For Each mode In {"PointsToPolylines", "PointsToPolygons", "PointsToMultipoints"}
            Dim log As String = Logged(
                Sub()
                    Using w As New PointsToPolylinesZMWizard(mode)
                        w.Show()
                        w.cmbLay.Text = ProximityWizardsTests.Wells
                        w.txtResult.Text = IO.Path.Combine(Dir, "zm23.shp")
                        ' With the layer and output set but no ID field picked, the check stops on
                        ' the missing point ID.
                        Assert.Equal("Не задан ID точек", w.labMessage.Text)
                        w.cmbID.SelectedItem = "code"
                        Assert.True(w.cmdFinish.Enabled)
                        Assert.Equal("Операция прервана из-за возникших ошибок.", Finish(w.cmdFinish))
                    End Using
                End Sub)
            Assert.Contains(mode & ": ", log)
            ' Exactly one of the three mode prefixes may appear. The wizard has to log the mode it
            ' was built with, not a fixed or default one.
            Assert.Equal(1, {"PointsToPolylines: ", "PointsToPolygons: ", "PointsToMultipoints: "}.Count(Function(p) log.Contains(p)))
        Next
    End Sub

    <Fact>
    Public Sub ConvertersAskForAnInputThatOpensAndAnOutput()
        ' All five converters use the control names cmbLay, txtResult, labMessage and cmdFinish,
        ' so one loop drives them through Controls.Find instead of typed fields.
        Dim wizards As Form() = {New ExplodeWizard(), New MultipointToPointWizard(), New MultipointToPolylineWizard(),
                                 New PolylineToMultipointWizard(), New PolylinesToPointsWizard()}
        For Each w In wizards
            w.Show()
            ' Find with True searches nested containers, and the first match is taken; a form
            ' without that name makes the indexer throw.
            Dim c = Function(name As String) w.Controls.Find(name, True)(0)
            c("cmbLay").Text = IO.Path.Combine(Dir, "none.shp")
            Assert.False(c("cmdFinish").Enabled)
            ' Assert.Contains passes if the label equals either entry, the numeric id or the
            ' English text.
            Assert.Contains(c("labMessage").Text, {"45737", "Input layer not found: "})
            c("cmbLay").Text = ProximityWizardsTests.Roads
            ' A layer that opens moves the check on to the still empty output name.
            Assert.Contains(c("labMessage").Text, {"45796", "Invalid output file name:"})
            c("txtResult").Text = IO.Path.Combine(Dir, "conv23.shp")
            Assert.True(c("cmdFinish").Enabled)
            ' The forms are built in an array, not in a Using block, so each is disposed here
            ' after its checks.
            w.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub MultipointToPointFinishReachesTheEngineWhichRefusesTheUnregisteredInstall()
        ' A non-empty marker is stored before Finish, so the final assert shows that Finish
        ' cleared the result path rather than that it was never set.
        App.ResultStore.ResultPath = "earlier"
        Using w As New MultipointToPointWizard()
            w.Show()
            w.cmbLay.Text = ProximityWizardsTests.Wells
            w.txtResult.Text = IO.Path.Combine(Dir, "points23.shp")
            Assert.Equal("The MultipointToPoint operation completed with errors.", Finish(w.cmdFinish))
            ' After the failed run, Finish leaves the form hidden.
            Assert.False(w.Visible)
        End Using
        Assert.Equal("", App.ResultStore.ResultPath)
    End Sub
End Class
