Imports OSGeo

''' <summary>
''' The main window's other screens: About, the engine's Settings and Log screens opened by the main
''' window's buttons, the query builder on a layer, and the environment check's install path.
''' </summary>
Public Class ScreensTests
    ''' <summary>
    ''' Initialised once for the class, so the settings variable and the engine's temp folder point
    ''' into this run's folder before any test reads Dir.
    ''' </summary>
    Private Shared ReadOnly Dir As String = NewDir()

    ' The engine keeps its settings under XDG_DATA_HOME (LocalApplicationData under Mono) and its log in
    ' its temp folder: both in one folder per run.
    Private Shared Function NewDir() As String
        ' The "N" format writes the GUID as 32 hex digits without hyphens, which gives each run
        ' its own folder name.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ScreensTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(path)
        ' The variable is set for this process only, and before any settings are loaded, so saving
        ' and loading settings use the run folder.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", IO.Path.Combine(path, "settings"))
        ' The temp folder is set through a fresh instance that is then dropped, so the engine's
        ' log lands under path from here on.
        Call New AlneRix.CYVOVOOutRun(False).SetTempFolder(path)
        Return path
    End Function

    ''' <summary>
    ''' Runs open, which shows a modal T, and plays the user on it with act; the form is closed after
    ''' act, and a failed assertion in act fails the test.
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal open As Action, ByVal act As Action(Of T))
        ' Shared between the timer handler and the code after open, which runs once the modal form
        ' has closed.
        Dim done As Boolean = False
        Dim failure As Exception = Nothing
        ' The Tick handler runs on the UI thread inside the modal form's own message loop, while
        ' open() is still blocked showing the form.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                     ' Ticks before the form exists or becomes visible are
                                     ' skipped. done stops a second run if a tick arrives while
                                     ' act is still running.
                                     If f Is Nothing OrElse Not f.Visible OrElse done Then Return
                                     done = True
                                     ' The timer is stopped before act so that clicks in act that
                                     ' pump messages do not re-enter the handler.
                                     tmr.Stop()
                                     Try
                                         act(f)
                                     Catch ex As Exception
                                         ' An exception thrown inside a tick would not reach the
                                         ' test through the modal call, so it is kept and rethrown
                                         ' after open returns.
                                         failure = ex
                                     Finally
                                         ' Closing the form, if act left it open, ends the modal
                                         ' loop so that open returns and the test cannot hang.
                                         If f.Visible Then f.Close()
                                     End Try
                                 End Sub
            tmr.Start()
            ' open blocks until the form closes, and the timer acts on the form meanwhile.
            open()
        End Using
        If failure IsNot Nothing Then Throw failure
        ' done stays False if the expected form never became visible, for example when open showed
        ' a different form or none.
        Assert.True(done)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndTheUnregisteredState()
        Using main As New App.MainForm()
            main.Show()
            ' PerformClick on the main window's button is passed as the Action that shows the
            ' modal About box.
            WhenShown(Of App.AboutBox)(AddressOf main.btnAbout.PerformClick,
                Sub(f)
                    Assert.Equal("Version 12.8", f.labVersion.Text)
                    Assert.Equal("Unregistered", f.labLicensed.Text)
                    f.cmdOK.PerformClick()
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsChangedInTheFormReachTheEngineAndSurviveARestart()
        ' FullName gives the absolute path that is typed into the settings form and later checked
        ' for the log file.
        Dim temp As String = IO.Directory.CreateDirectory(IO.Path.Combine(Dir, "temp")).FullName
        Using main As New App.MainForm()
            main.Show()
            ' A tolerance out of the engine's range keeps the form open; no MsgBox is answered here, so
            ' only valid values are given.
            WhenShown(Of DataAccess.ShapeOptionsForm)(AddressOf main.btnSettings.PerformClick,
                Sub(f)
                    f.txtResult.Text = temp
                    ' The value typed into TextBox1 is read back as curvesDensificationTolerance
                    ' after the reload.
                    f.TextBox1.Text = "3.5"
                    f.chkProgress.Checked = True
                    f.chkDebugMode.Checked = True
                    f.chkCloseMain.Checked = True
                    f.cmdOK.PerformClick()
                End Sub)
        End Using
        ' A fresh Load reads what the form saved, as a restart would, rather than the in-memory
        ' values.
        Dim restarted = DataAccess.EngineSettings.Load()
        Assert.Equal(3.5, restarted.curvesDensificationTolerance)
        Assert.True(restarted.useProgress)
        Assert.True(restarted.runInDebug)
        Assert.True(restarted.closeMain)
        ' The memory option is left untouched in the form and must stay False after the reload.
        Assert.False(restarted.useMemory)
        ' The engine writes its log in the chosen folder.
        Call New AlneRix.CYVOVOOutRun(False).WriteLogEntry("settings", "ScreensTests")
        ' The log file appears in the folder chosen in the form, not in the run folder set by
        ' NewDir.
        Assert.True(IO.File.Exists(IO.Path.Combine(temp, "VelriVan.log")))
    End Sub

    <Fact>
    Public Sub LogFormShowsALineTheEngineWroteAndClearsIt()
        ' The GUID makes the line unique, so an entry from an earlier run cannot satisfy the
        ' assertion.
        Dim line As String = "screens " & Guid.NewGuid().ToString("N")
        Call New AlneRix.CYVOVOOutRun(False).WriteLogEntry(line, "ScreensTests")
        Dim shown As String = "", cleared As String = ""
        Using main As New App.MainForm()
            main.Show()
            WhenShown(Of DataAccess.LogForm)(AddressOf main.btnLog.PerformClick,
                Sub(f)
                    ' The log text is captured inside act and asserted after the form closes,
                    ' before and after Clear is pressed.
                    shown = f.logTB.Text
                    f.cmdClear.PerformClick()
                    cleared = f.logTB.Text
                    f.cmdClose.PerformClick()
                End Sub)
        End Using
        ' Each log line holds the message, two spaces, then the source name.
        Assert.Contains(line & "  ScreensTests", shown)
        Assert.DoesNotContain(line, cleared)
    End Sub

    <Fact>
    Public Sub QueryBuilderReportsAWrongExpressionCountsARightOneAndHandsItBack()
        ' Each feature string is geometry|name|pop. There are four points, and two of them share b
        ' and 15.
        Dim shp As String = AddLayer(IO.Path.Combine(Dir, "towns.shp"), "towns", OGR.wkbGeometryType.wkbPoint, 0, "name:String pop:Integer",
                                     "POINT (1 2)|c|25", "POINT (1 2)|a|5", "POINT (1 2)|b|15", "POINT (1 2)|b|15")
        Dim builder As New App.QueryBuilderForm(shp)
        Dim expression As String = Nothing
        ' GetExpressionSql shows the builder modally and returns the expression when it closes, so
        ' the open action stores its result.
        WhenShown(Of App.QueryBuilderForm)(Sub() expression = builder.GetExpressionSql(),
            Sub(f)
                Assert.Equal({"name", "pop"}, f.lstFields.Items.Cast(Of String)())
                f.lstFields.SelectedIndex = 0
                f.cmdUnique.PerformClick()
                ' Unique values of name come back quoted and sorted, and b is listed once although
                ' two features carry it.
                Assert.Equal({"'a'", "'b'", "'c'"}, f.lstValues.Items.Cast(Of String)())
                f.txtExpression.Text = "pop >"
                f.cmdRun.PerformClick()
                Assert.StartsWith("The expression is not valid", f.labResult.Text)
                ' An invalid expression is only reported, and the builder stays open.
                Assert.True(f.Visible)
                f.txtExpression.Text = "pop"
                ' The caret is placed after "pop"; cmdG inserts its operator there, and "10" is
                ' typed at the new caret, giving the "pop > 10" checked at the end.
                f.txtExpression.SelectionStart = 3
                f.cmdG.PerformClick()
                f.txtExpression.SelectedText = "10"
                f.cmdValidate.PerformClick()
                ' pop > 10 matches 25, 15 and 15, so the duplicate feature counts and the total is
                ' 3.
                Assert.Equal("3 features selected", f.labResult.Text)
                ' Run with a valid expression closes the builder, which hands the expression back
                ' to GetExpressionSql.
                f.cmdRun.PerformClick()
            End Sub)
        Assert.Equal("pop > 10", expression)
    End Sub

    <Fact>
    Public Sub EnvironmentCheckWritesTheInstallPathTheAddInsRead()
        Const key As String = "HKEY_CURRENT_USER\SOFTWARE\MiviLin\VelriVan"
        ' The current value is kept so that the test can put the user's registry back as it was.
        Dim before As Object = Microsoft.Win32.Registry.GetValue(key, "InstallPath", Nothing)
        Try
            Using f As New App.EnvironmentCheckForm()
                f.Show()
                Assert.Equal("available", f.labDriverShape.Text)
                Assert.Equal("available", f.labOpenFileGDB.Text)
                ' cmdUser writes the application's startup folder as InstallPath under the current
                ' user's key.
                f.cmdUser.PerformClick()
                Assert.Equal(Application.StartupPath, Microsoft.Win32.Registry.GetValue(key, "InstallPath", Nothing))
                Assert.Contains(Application.StartupPath, f.labUser.Text)
            End Using
        Finally
            If before IsNot Nothing Then
                ' An existing value is restored as it was.
                Microsoft.Win32.Registry.SetValue(key, "InstallPath", before)
            Else
                ' Passing False means no exception is thrown if the value is already absent.
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\MiviLin\VelriVan", True).DeleteValue("InstallPath", False)
            End If
        End Try
    End Sub
End Class
