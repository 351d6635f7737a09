''' <summary>
''' A wizard form that collects an input polyline layer, an output layer, a smoothing method with
''' its parameters, and optional densify and generalize distances, then runs the chosen smoothing
''' through an AlneRix.CYVOVOOutRun instance. Layer pickers, text edits and check boxes all route to
''' SetupParams, which validates the inputs in a fixed order and enables cmdFinish only when every
''' check passes. cmdFinish reads the same controls, calls the smoothing method that matches the
''' checked option, records the output path on success, and shows the shared ResultDialog at the
''' wizard's position before closing. The folders for both file dialogs are kept in
''' App.AppGlobals.Settings, so each picker reopens where the last choice was made.
''' </summary>
Public Class SmoothPolylinesWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up suffix; it is used only to build the help URL in
    ''' the constructor.
    ''' </summary>
    Private helpPath As String
    ''' <summary>
    ''' Geometry types passed to LoadLayers; the constructor fills it with Polyline alone.
    ''' </summary>
    Private fGeos As List(Of GeoCore.GeoType)
    Public Sub New()
        ' The help path needs only workspace info, so it is built before InitializeComponent;
        ' navigation waits until after, because helpBrowser exists only once the components are
        ' created.
        helpPath = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
        InitializeComponent()
        Dim url As String = App.StringTable.Lookup(26263) + helpPath + App.StringTable.Lookup(100578)
        helpBrowser.Navigate(url)
        fGeos = New List(Of GeoCore.GeoType)
        fGeos.Add(GeoCore.GeoType.Polyline)
        labMessage.Text = ""

        ' cmbPar1 offers 2 to 20 (19 items) with 5 as the default; cmbPar2 starts with 3 to 10 and
        ' a default of 3, the same list the B-spline option rebuilds.
        cmbPar1.Items.Clear()
        For i As Integer = 2 To 20
            Dim z As Integer = cmbPar1.Items.Add(CStr(i))
        Next
        cmbPar1.Text = 5
        For i As Integer = 3 To 10
            Dim z As Integer = cmbPar2.Items.Add(CStr(i))
        Next
        cmbPar2.Text = 3
        ' Runs last, after fGeos is filled, because fGeos is what it passes to LoadLayers.
        mLayersList()
    End Sub
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim z As GeoCore.GeoFileItem
            Dim inpath As String = App.AppGlobals.Settings.inputDialogPath

            Dim dlg As New GeoCore.Tools.ValbeLix
            ' The dialog opens at the last input folder, and FFProc limits the listed items to
            ' polylines.
            dlg.SetPath(inpath)
            dlg.Filter = AddressOf FFProc
            Dim ret As DialogResult = dlg.ShowDialog
            z = dlg.GeoFileItem
            ' Cancelling or choosing nothing yields Nothing, and the combo is left unchanged.
            If z Is Nothing Then
                Exit Sub
            End If

            Dim fullLayName As String = z.FullFeatureName

            ' For a FileGDB the remembered path is the geodatabase itself; for other types it is
            ' the containing folder.
            If z.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = z.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(z.FullFileName)
            End If

            ' The name is appended even if it is already listed, so duplicates can appear;
            ' selecting the new last item raises TextChanged, which runs SetupParams before the
            ' explicit call below.
            Dim z0 = cmbLay.Items.Add(fullLayName)
            Dim ind As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ind
            SetupParams()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Input-dialog filter that accepts only polyline items.
    ''' </summary>
    Private Function FFProc(fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function
    ''' <summary>
    ''' Output-dialog filter that accepts FileGDB or MapInfo targets.
    ''' </summary>
    Private Function FFProc2(fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or fi.GeoItem.FileType = GeoCore.GeoFileType.MapInfo
    End Function
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim resstr As String
            ' With no input layer chosen, a message is shown and no output dialog opens.
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim preres As Boolean
            Dim test As Boolean

            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim ouipath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(ouipath)
            dlg.Filter = AddressOf FFProc2
            Dim r As GeoCore.GeoFileItem = dlg.Save()

            If Not r Is Nothing Then
                If r.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A FileGDB output is written as the database path, a looked-up separator and
                    ' the layer name; other types use the file path alone.
                    resstr = r.FullFileName + App.StringTable.Lookup(5310) + r.LayerName
                    App.AppGlobals.Settings.outputDialogPath = r.FullFileName
                Else
                    resstr = r.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(r.FullFileName)
                End If
                ' Only a path that passes IsValidPath is checked with IsLayerFileValid, and a
                ' failure there shows a message and clears resstr; a path that fails IsValidPath
                ' is kept as is.
                test = App.PathValidator.IsValidPath(resstr, App.StringTable.Lookup(1586))
                If test Then
                    preres = App.LayerService.IsLayerFileValid(resstr)
                    If Not preres Then
                        Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) + resstr, MsgBoxStyle.OkOnly)
                        resstr = String.Empty
                    End If
                End If
            Else
                resstr = String.Empty
            End If

            ' Whatever resstr ends up as, including empty after a cancel, goes through
            ' BuildResultPath; setting the textbox also raises TextChanged and runs SetupParams.
            Dim result1 As String = App.LayerService.BuildResultPath(resstr)
            txtResult.Text = result1
            SetupParams()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output on error makes SetupParams disable Finish through TextChanged.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim mC As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim InputLayer As String = cmbLay.Text
        Dim OutputLayer As String = txtResult.Text
        Dim e0 As String = String.Empty
        ' On failure CheckLayerSelection puts the message in e0, and the wizard shows it in
        ' ResultDialog and closes without smoothing.
        Dim testOk As Boolean = App.InputValidator.CheckLayerSelection(InputLayer, e0, "")
        If Not testOk Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = e0
            App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim result1 As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim method As String
        If opBezier.Checked Then
            method = App.StringTable.Lookup(97082)
        ElseIf opB.Checked Then
            method = App.StringTable.Lookup(97095)
        ElseIf opT.Checked Then
            method = App.StringTable.Lookup(97110)
        Else
            method = App.StringTable.Lookup(97125)
        End If

        ' Both parameters are parsed from the combo text as Int16; par2 is passed only to the
        ' B-spline and T-spline calls.
        Dim par1 As Int16 = Convert.ToInt16(cmbPar1.Text)
        Dim par2 As Int16 = Convert.ToInt16(cmbPar2.Text)
        Dim densify As Double
        ' A distance becomes 0 when its box is unchecked or its text is empty; while checked,
        ' SetupParams already rejects nonnumeric or nonpositive text, so a checked box holding
        ' "2.5" passes 2.5.
        If chkDensify.Checked Then
            If txtDensify.Text = String.Empty Then
                densify = 0
            Else
                densify = Convert.ToDouble(txtDensify.Text)
            End If
        Else
            densify = 0
        End If
        Dim generalize As Double
        If chkGeneralize.Checked Then
            If txtGeneralize.Text = String.Empty Then
                generalize = 0
            Else
                generalize = Convert.ToDouble(txtGeneralize.Text)
            End If
        Else
            generalize = 0
        End If

        Dim test As Integer
        ' The option order matches the method selection above: Bezier, B, T, and any other state
        ' falls back to SmoothBezier.
        If opBezier.Checked Then
            test = mC.SmoothBezier(InputLayer, OutputLayer, par1, densify, generalize)
        ElseIf opB.Checked Then
            test = mC.SmoothBSpline(InputLayer, OutputLayer, par1, par2, densify, generalize)
        ElseIf opT.Checked Then
            test = mC.SmoothTSpline(InputLayer, OutputLayer, par1, par2, densify, generalize)
        Else
            test = mC.SmoothBezier(InputLayer, OutputLayer, par1, densify, generalize)
        End If

        ' A return of 0 counts as success and saves the output path; any other value clears
        ' ResultStore.ResultPath.
        If test = 0 Then
            App.ResultStore.SaveResultPath(OutputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' ResultDialog is placed at the wizard's top-left corner and given the wizard's owner,
        ' shown modally, and the wizard then closes and disposes itself.
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        SetupParams()
    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        SetupParams()
    End Sub
    ''' <summary>
    ''' Checks run in order (input not blank, input a valid path, output not blank, densify,
    ''' generalize), and the first failure sets labMessage, disables Finish and returns. The unit
    ''' labels are refreshed once the input passes, even if the output is still blank.
    ''' </summary>
    Private Sub SetupParams()
        Dim inputLay As String = cmbLay.Text
        If Trim(inputLay).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not App.PathValidator.IsValidPath(inputLay, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputLay)
        lblUnits1.Text = App.LayerService.GetLayerSrefLinearUnits(inputLay)

        Dim resLay As String = txtResult.Text
        If Trim(resLay).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim ddens As Double
        If chkDensify.Checked Then
            ' For example, a checked box holding "0" is numeric but fails the <= 0 test, and "abc"
            ' fails IsNumeric; both get the same message.
            If IsNumeric(Trim(txtDensify.Text)) Then
                ddens = Convert.ToDouble(Trim(txtDensify.Text))
                If ddens <= 0 Then
                    labMessage.Text = App.StringTable.Lookup(95924)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = App.StringTable.Lookup(95924)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Dim dgen As Double
        If chkGeneralize.Checked Then
            If IsNumeric(Trim(txtGeneralize.Text)) Then
                dgen = Convert.ToDouble(Trim(txtGeneralize.Text))
                If dgen <= 0 Then
                    labMessage.Text = App.StringTable.Lookup(96144)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = App.StringTable.Lookup(96144)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        ' Reached only when every check passed.
        labMessage.Text = String.Empty
        cmdFinish.Enabled = True
    End Sub
    ''' <summary>
    ''' Fills cmbLay with layers of the types in fGeos, which is polylines only. Any exception is
    ''' shown in a message box and leaves the list as far as it got.
    ''' </summary>
    Private Sub mLayersList()
        Dim coll As New Microsoft.VisualBasic.Collection
        Try
            coll = App.LayerService.LoadLayers(fGeos)
            If Not coll Is Nothing Then
                If coll.Count > 0 Then
                    For i As Int32 = 1 To coll.Count
                        cmbLay.Items.Add(coll.Item(i))
                    Next
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by both distance boxes; FilterKeyChar decides whether the typed key is swallowed.
    ''' </summary>
    Private Sub txtDensify_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDensify.KeyPress, txtGeneralize.KeyPress
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim char1 As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, char1, False)
    End Sub
    ''' <summary>
    ''' Shared by both distance boxes, so any edit re-validates the form.
    ''' </summary>
    Private Sub txtDensify_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDensify.TextChanged, txtGeneralize.TextChanged
        SetupParams()
    End Sub
    ''' <summary>
    ''' Hiding the box keeps its text, but both SetupParams and cmdFinish ignore it while the box is
    ''' unchecked.
    ''' </summary>
    Private Sub chkDensify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDensify.CheckedChanged
        If chkDensify.Checked Then
            txtDensify.Visible = True
            lblUnits.Visible = True
        Else
            txtDensify.Visible = False
            lblUnits.Visible = False
        End If
        SetupParams()
    End Sub
    Private Sub chkGeneralize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGeneralize.CheckedChanged
        If chkGeneralize.Checked Then
            txtGeneralize.Visible = True
            lblUnits1.Visible = True
        Else
            txtGeneralize.Visible = False
            lblUnits1.Visible = False
        End If
        SetupParams()
    End Sub
    ''' <summary>
    ''' One handler for all three options. Bezier hides the second parameter, B-spline rebuilds it
    ''' as 3 to 10 with a default of 3, and T-spline as 1 to 100 with a default of 10; each rebuild
    ''' discards the previous choice.
    ''' </summary>
    Private Sub opBezier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opBezier.Click, opB.Click, opT.Click
        If opBezier.Checked Then
            cmbPar2.Visible = False
            labPar2.Visible = False
        ElseIf opB.Checked Then
            labPar2.Text = "Degree:"
            cmbPar2.Visible = True
            labPar2.Visible = True
            cmbPar2.Items.Clear()
            For i As Integer = 3 To 10
                Dim z As Integer = cmbPar2.Items.Add(CStr(i))
            Next
            cmbPar2.Text = 3
        ElseIf opT.Checked Then
            labPar2.Text = App.StringTable.Lookup(97140)
            cmbPar2.Visible = True
            labPar2.Visible = True
            cmbPar2.Items.Clear()
            For i As Integer = 1 To 100
                Dim z As Integer = cmbPar2.Items.Add(CStr(i))
            Next
            cmbPar2.Text = 10
        End If
    End Sub
End Class
