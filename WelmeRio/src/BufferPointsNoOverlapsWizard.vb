''' <summary>
''' Collects a point input layer, an output path and a buffer distance, passes them to
''' AlneRix.CYVOVOOutRun.BufferPointsNoOverlaps, and reports the outcome in the shared result
''' dialog. The constructor fills the input combo from the loaded point layers. The two browse
''' buttons add an input layer or build an output path, and each remembers the chosen folder in the
''' app settings. Every change to the input, output or distance text goes through SetCta, which is
''' the only code in this class that enables Finish, so the run can start only after all three
''' values pass its checks.
''' </summary>
Public Class BufferPointsNoOverlapsWizard

    ''' <summary>
    ''' Built when the instance is created, before the constructor body runs. The constructor then
    ''' points the help browser at this file.
    ''' </summary>
    Dim appPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\Docs\Tool_Help.html"
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to choose which loaded layers appear in the
    ''' input list.
    ''' </summary>
    Dim etOrigTypes As List(Of GeoCore.GeoType)


    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'ESEGUIRE OGNI EVENTUALE INIZIALIZZAZIONE DOPO LA CHIAMATA A InitializeComponent().

        Dim myHtml As String = "<meta http-equiv=""refresh"" content=""0.1; url=" & appPath & """>"
        ' The help page is loaded through a meta refresh redirect instead of being set directly,
        ' so the browser moves to the local file after about 0.1 seconds.
        helpBrowser.DocumentText = myHtml


        etOrigTypes = New List(Of GeoCore.GeoType)
        ' Populate and the IsArea dialog filter both limit input to point layers (the entry reads
        ' points). Keep the two in step.
        etOrigTypes.Add(GeoCore.GeoType.Point)

        ' The message is cleared before Populate runs. Populate only adds items and selects none,
        ' so the input text stays empty until the user picks a layer.
        labMessage.Text = ""
        Populate()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            Dim theLayerName As String
            Dim etDialog As New GeoCore.Tools.ValbeLix
            Dim initialDir As String = App.AppGlobals.Settings.inputDialogPath
            'SetPath set a directory path in addition to the file type filter. 
            etDialog.SetPath(initialDir)
            ' Only point layers are offered in the dialog, the same type that Populate loads.
            etDialog.Filter = AddressOf IsArea

            etDialog.ShowDialog()
            Dim gfi As GeoCore.GeoFileItem = etDialog.GeoFileItem

            ' With no item chosen, the list and the saved folder stay as they are.
            If gfi Is Nothing Then Exit Sub

            theLayerName = gfi.FullFeatureName

            ' For a file geodatabase the geodatabase path itself is remembered, so the next dialog
            ' reopens inside it. For other files the containing folder is kept.
            If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
            End If

            ' Items.Add does not check for duplicates, so choosing the same layer twice lists it
            ' twice. Selecting the last index makes the newly added name the current text.
            cmbLay.Items.Add(theLayerName)
            Dim count As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = count

            SetCta()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsArea(ByVal aGeo As GeoCore.Tools.FileItem) As Boolean
        Return aGeo.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    Private Function IsConv(ByVal aGeo As GeoCore.Tools.FileItem) As Boolean

        ' Limits the save dialog to file geodatabase and shapefile targets.
        Return (aGeo.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (aGeo.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)

    End Function


    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            'if no input layer display message

            If cmbLay.Text = String.Empty Then
                Dim a As MsgBoxResult = MsgBox("Select Input Layer", , "Necessary Input Layer")
                Exit Sub
            End If

            Dim theLayerName As String
            Dim etDialog As New GeoCore.Tools.ValbeLix
            Dim initialDir As String = App.AppGlobals.Settings.outputDialogPath
            Dim adjLayerName As String
            'SetPath set a directory path in addition to the file type filter. 
            etDialog.SetPath(initialDir)
            etDialog.Filter = AddressOf IsConv
            Dim theGF As GeoCore.GeoFileItem = etDialog.Save()
            If theGF IsNot Nothing Then

                ' In a geodatabase the result path is the geodatabase path plus the layer name,
                ' for example a gdb path and layer Buf give gdbpath\Buf. A shapefile uses its full
                ' file name.
                If theGF.FileType = GeoCore.GeoFileType.FileGDB Then
                    theLayerName = theGF.FullFileName & "\" & theGF.LayerName
                    App.AppGlobals.Settings.outputDialogPath = theGF.FullFileName
                Else
                    theLayerName = theGF.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(theGF.FullFileName)
                End If

                ' When the path passes the check but LayerService reports the file as not valid,
                ' the user is told and the name is dropped.
                If App.PathValidator.IsValidPath(theLayerName, App.StringTable.Lookup(1586)) Then

                    If App.LayerService.IsLayerFileValid(theLayerName) = False Then
                        Dim a As MsgBoxResult = MsgBox("Impossible to delete " & theLayerName)
                        theLayerName = String.Empty
                    End If
                End If

            Else
                theLayerName = String.Empty
            End If

            ' This also runs for an empty name, after a failed check or with no save choice, and
            ' its return value becomes the output text.
            adjLayerName = App.LayerService.BuildResultPath(theLayerName)

            txtResult.Text = adjLayerName
            SetCta()

        Catch ex As Exception
            Dim a As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the output on any failure makes SetCta disable Finish through the
            ' TextChanged handler.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click


        Dim cls As New AlneRix.CYVOVOOutRun(True, "AlneRix")

        Dim inpLayerName As String = cmbLay.Text
        Dim outLayerName As String = txtResult.Text

        Dim testResult As String = ""
        ' A failed selection check shows the validator's message over this form and closes the
        ' wizard without running the buffer.
        If Not App.InputValidator.CheckLayerSelection(inpLayerName, testResult, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = testResult
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Dispose()
            Exit Sub
        End If


        Dim density As Double

        ' SetCta keeps Finish disabled unless the distance is numeric and above zero. A
        ' non-numeric value here just returns without a message.
        If IsNumeric(txtBufferDist.Text) Then
            density = Convert.ToDouble(txtBufferDist.Text)

        Else
            Exit Sub
        End If

        ' A return of 0 counts as success, and any other value is treated as a process error.
        Dim res1 As Integer = cls.BufferPointsNoOverlaps(inpLayerName, outLayerName, density)

        ' Only a successful run stores the output path. A failure clears the stored result path.
        If res1 = 0 Then
            App.ResultStore.SaveResultPath(outLayerName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Function completed successfully"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Function not completed.  Process error"
        End If


        ' The result dialog opens modally at this form's position with the same owner. The wizard
        ' closes and is disposed once the dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Dispose()


    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        SetCta()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        SetCta()
    End Sub
    ''' <summary>
    ''' The checks run in order and stop at the first failure, writing its message and disabling
    ''' Finish: empty input, invalid input path, empty output, then distance. Passing the input
    ''' checks also refreshes the units label from the layer. For example, a distance of 0 or abc
    ''' shows the same distance message, while 2.5 with valid names clears the message and enables
    ''' Finish.
    ''' </summary>
    Private Sub SetCta()


        Dim inName As String
        Dim outName As String

        inName = cmbLay.Text

        'input Check
        If Trim(inName).Length = 0 Then
            labMessage.Text = "Select Input Layer"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If App.PathValidator.IsValidPath(inName, App.StringTable.Lookup(1586)) = False Then
                labMessage.Text = "Unknown Input Layer"
                cmdFinish.Enabled = False
                Exit Sub
            Else
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inName)
            End If
        End If

        outName = txtResult.Text
        'Output Layer check
        If Trim(outName).Length = 0 Then

            labMessage.Text = "Select Output Layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The text is trimmed before both the numeric test and the conversion, so surrounding
        ' spaces are accepted.
        If IsNumeric(Trim(txtBufferDist.Text)) Then
            Dim testNum As Double = Convert.ToDouble(Trim(txtBufferDist.Text))
            If testNum <= 0 Then
                labMessage.Text = App.StringTable.Lookup(74796)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(74796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub


    Private Sub Populate()

        Dim collInp As New Collection

        ' Any load error is shown in a message box and can leave the list partly filled.
        Try

            ' A Nothing result leaves the list empty.
            collInp = App.LayerService.LoadLayers(etOrigTypes)
            If collInp Is Nothing Then Exit Sub

            If collInp.Count > 0 Then
                ' VB Collection is one-based, so the loop runs from 1 to Count.
                For k As Integer = 1 To collInp.Count
                    cmbLay.Items.Add(collInp.Item(k))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtBufferDist_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferDist.KeyPress

        Dim tb As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' The return value of FilterKeyChar becomes Handled, so a True result swallows the key
        ' before it reaches the box.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, c, False)

    End Sub

    Private Sub txtBufferDist_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBufferDist.TextChanged
        ' Each edit to the distance re-runs SetCta, so Finish follows the current value as it is
        ' typed.
        SetCta()
    End Sub
End Class
