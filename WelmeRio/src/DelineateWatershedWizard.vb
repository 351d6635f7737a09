' Gathers the inputs for one catchment delineation run: an input network raster, a result path, an
' output sinks path and an optional point barrier. It then passes them to SDNDelineateCatchment
' and reports the outcome in the shared result dialog. Each picker writes its text box and then
' calls btnOkState, which enables Finish only when every required field is filled. The output
' pickers share AppGlobals.Settings.outputDialogPath and the input and barrier pickers share
' inputDialogPath, so each dialog reopens where the last one of its kind left off. The output and
' barrier pickers refuse to open until an input network has been chosen.
Imports System.IO
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class DelineateWatershedWizard
    ''' <summary>
    ''' Plain concatenation adds no separator, so the looked-up text must supply one. The value is
    ''' used both to build the help URL and as the helper's second constructor argument in
    ''' cmdFinish_Click.
    ''' </summary>
    Dim wizTopic As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; the constructor adds only GeoType.Point.
    ''' </summary>
    Private barrierTypes As List(Of GeoType)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim helpTopic As String = "file:///" + wizTopic + StringTable.Lookup(83709)
        helpBrowser.Navigate(helpTopic)

        barrierTypes = New List(Of GeoType)
        barrierTypes.Add(GeoType.Point)
        ' barrierTypes must be filled before this call, otherwise LoadLayers receives an empty
        ' type list.
        LoadBarrierItems()

        ' No validation runs here, so the message label stays blank until a picker or text change
        ' first calls btnOkState.
        labMessage.Text = ""
    End Sub

    ''' <summary>
    ''' Fills the barrier combo from LoadLayers. A Nothing or empty result leaves the combo
    ''' unchanged, and an exception keeps whatever items were added before it was thrown.
    ''' </summary>
    Private Sub LoadBarrierItems()
        Dim barrierItems As Collection = New Microsoft.VisualBasic.Collection
        Try
            barrierItems = LayerService.LoadLayers(barrierTypes)
            If ((barrierItems Is Nothing) = False) Then
                Dim i As Integer
                If barrierItems.Count > 0 Then
                    ' Microsoft.VisualBasic.Collection is 1-based, hence 1 To Count rather than 0
                    ' To Count - 1.
                    For i = 1 To barrierItems.Count
                        cmbBarrier.Items.Add(barrierItems(i))
                    Next
                End If
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The barrier dialog filter accepts only point items (the entry reads point barriers), the same
    ''' type preloaded into the combo.
    ''' </summary>
    Private Function fpPoly(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Point)

    End Function


    Private Function psFileItem(ByVal item As FileItem) As Boolean

        ' Save-dialog filter that accepts only file-geodatabase or raster items. Both comparisons
        ' are evaluated because Or does not short-circuit.
        Return ((item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.Raster))

    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If txtInputNetwork.Text = String.Empty Then
                MsgBox("You need to specify an input network.", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fdSaveOutputDialog As New ValbeLix()

            Dim inputDialogPath As String = AppGlobals.Settings.outputDialogPath
            fdSaveOutputDialog.SetPath(inputDialogPath)
            fdSaveOutputDialog.Filter = AddressOf psFileItem

            Dim outputItem As GeoFileItem = fdSaveOutputDialog.Save()

            Dim refFullFileName As String
            If (outputItem Is Nothing) = False Then
                ' For a geodatabase, FullFileName is the .gdb container, so the layer name is
                ' appended and the container itself is remembered. For example, C:\d\x.gdb with
                ' layer basin gives C:\d\x.gdb\basin. For other types, the file's parent folder is
                ' remembered instead.
                If (outputItem.FileType = GeoFileType.FileGdb) Then
                    refFullFileName = outputItem.FullFileName + "\" + outputItem.LayerName
                    AppGlobals.Settings.outputDialogPath = outputItem.FullFileName
                Else
                    refFullFileName = outputItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(outputItem.FullFileName)

                End If

                ' Only paths that IsValidPath accepts against ".gdb" are checked by
                ' IsLayerFileValid; a failure blanks the path after warning the user.
                If (PathValidator.IsValidPath(refFullFileName, ".gdb")) Then
                    Dim bValid As Boolean = LayerService.IsLayerFileValid(refFullFileName)
                    If bValid = False Then
                        MsgBox("Invalid Extension. " + refFullFileName, MsgBoxStyle.OkOnly, Nothing)
                        refFullFileName = String.Empty
                    End If
                End If
            Else
                refFullFileName = String.Empty
            End If

            ' A cancelled or rejected choice reaches here as an empty string, and whatever
            ' BuildResultPath returns for it is shown.
            Dim shortName As String = LayerService.BuildResultPath(refFullFileName)
            txtResult.Text = shortName
            btnOkState()


        Catch ex As Exception
            ' After an error the result box is cleared, so the btnOkState call that follows
            ' disables Finish.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
            txtResult.Text = String.Empty
            btnOkState()
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim m_wizHelper As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, wizTopic)
        Dim inputNet As String = txtInputNetwork.Text

        Dim output As String = txtResult.Text
        Dim outSinks As String = txtOutSinks.Text
        ' The barrier is passed as the combo's raw text and may be empty, since btnOkState treats
        ' it as optional. A return value of 0 means success; anything else is reported as failure.
        Dim retVal As Integer = m_wizHelper.SDNDelineateCatchment(inputNet, output, outSinks, cmbBarrier.Text)

        If retVal = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "The process has ended successfully"
        Else
            ' On failure the stored result path is cleared so no stale output is kept.
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "The process has failed"
        End If

        ' Display the dialog modally
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' The shared result dialog opens at the wizard's top-left corner and is owned by the
        ' wizard's own owner. ShowDialog blocks, so Close and Dispose run only after the user
        ' dismisses it.
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOkState()
    End Sub

    Private Sub txtInputNetwork_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInputNetwork.TextChanged
        btnOkState()

    End Sub

    ''' <summary>
    ''' Checks fields in order: input network, result path, sinks path, then barrier. The first
    ''' failure sets its message, disables Finish and stops. Trim makes whitespace-only text count
    ''' as empty.
    ''' </summary>
    Private Sub btnOkState()
        If (Trim(txtInputNetwork.Text).Length = 0) Then
            labMessage.Text = "You must specify an input network"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim resultPath As String = txtResult.Text
        If (Trim(resultPath).Length = 0) Then
            labMessage.Text = "You must specify an output path"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim textOutSinks As String = txtOutSinks.Text
        If (Trim(textOutSinks).Length = 0) Then
            labMessage.Text = "You must specify an output streams network path"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' An empty barrier passes, but non-empty text must satisfy IsValidPath against ".gdb". A
        ' name selected from the combo must therefore meet the same path rule.
        If cmbBarrier.Text <> "" AndAlso Not PathValidator.IsValidPath(cmbBarrier.Text, ".gdb") Then
            labMessage.Text = "You must specify a valid barrier Me"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub


    Private Sub cmdInputNetwork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputNetwork.Click

        Try
            Dim file As String
            ' Shared with cmdSelectBarrier_Click, so choosing a network also moves where the
            ' barrier picker opens.
            Dim inputDialogPath = AppGlobals.Settings.inputDialogPath
            Using ofDataset As OpenFileDialog = New OpenFileDialog()
            ofDataset.Filter = "Raster Files|*.img;*.tif;*.jpg;*.sid|All Files|*.*"
            ofDataset.DefaultExt = "*.img"
            ofDataset.CheckPathExists = True
            ofDataset.CheckFileExists = True
            ofDataset.InitialDirectory = inputDialogPath
            ofDataset.FilterIndex = 0
            ofDataset.Title = "Input Network"


            If ofDataset.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                file = ofDataset.FileName
                ' Only a confirmed selection updates the remembered folder; cancelling leaves it
                ' as it was.
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(ofDataset.FileName)
            Else
                file = String.Empty
            End If
            End Using

            ' Setting the text raises txtInputNetwork_TextChanged, which re-runs btnOkState. A
            ' cancel therefore clears the network and disables Finish.
            txtInputNetwork.Text = file
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdResultSinks_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        btnOkState()
    End Sub

    Private Sub cmbSlopeDS_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim iBuf As TextBox
        iBuf = CType(sender, TextBox)

        Dim iKey As Char
        iKey = e.KeyChar
        ' Setting Handled to True discards the keystroke, so FilterKeyChar decides which
        ' characters reach the box. The CType cast requires the sender to be a TextBox.
        e.Handled = NativeMethods.FilterKeyChar(iBuf, iKey, False)
    End Sub

    Private Sub cmdSelectBarrier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectBarrier.Click
        If txtInputNetwork.Text = String.Empty Then
            MsgBox("Please select an input network.", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If

        Try
            Dim etSelect As New ValbeLix()

            Dim inputDialogPath = AppGlobals.Settings.inputDialogPath
            etSelect.SetPath(inputDialogPath)
            etSelect.Filter = AddressOf fpPoly
            etSelect.ShowDialog()
            Dim barrierItem As GeoFileItem = etSelect.GeoFileItem
            If Not barrierItem Is Nothing Then
                Dim barrier As String = barrierItem.FullFeatureName
                ' Uses the same container-versus-folder rule as the output pickers, but stores it
                ' in inputDialogPath.
                If barrierItem.FileType = GeoFileType.FileGdb Then
                    AppGlobals.Settings.inputDialogPath = barrierItem.FullFileName
                Else
                    AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(barrierItem.FullFileName)

                End If
                ' Each pick appends a new entry, so choosing the same feature twice lists it
                ' twice. Selecting the last index updates cmbBarrier.Text before btnOkState
                ' validates it.
                cmbBarrier.Items.Add(barrier)
                Dim lastInd As Integer = cmbBarrier.Items.Count - 1
                cmbBarrier.SelectedIndex = lastInd
                btnOkState()
            Else
                Exit Sub
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as cmdResult_Click, including the geodatabase path handling and the
    ''' IsLayerFileValid check, but writes txtOutSinks instead of txtResult.
    ''' </summary>
    Private Sub cmdResultSinks_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultSinks.Click
        Try
            If txtInputNetwork.Text = String.Empty Then
                MsgBox("You need to specify an input network.", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fdSaveOutputDialog As New ValbeLix()

            Dim inputDialogPath As String = AppGlobals.Settings.outputDialogPath
            fdSaveOutputDialog.SetPath(inputDialogPath)
            fdSaveOutputDialog.Filter = AddressOf psFileItem
            Dim outputItem As GeoFileItem = fdSaveOutputDialog.Save()

            Dim refFullFileName As String
            If (outputItem Is Nothing) = False Then


                If (outputItem.FileType = GeoFileType.FileGdb) Then
                    refFullFileName = outputItem.FullFileName + "\" + outputItem.LayerName
                    AppGlobals.Settings.outputDialogPath = outputItem.FullFileName
                Else
                    refFullFileName = outputItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(outputItem.FullFileName)

                End If

                If (PathValidator.IsValidPath(refFullFileName, ".gdb")) Then
                    Dim bValid As Boolean = LayerService.IsLayerFileValid(refFullFileName)
                    If bValid = False Then
                        MsgBox("Invalid Extension. " + refFullFileName, MsgBoxStyle.OkOnly, Nothing)
                        refFullFileName = String.Empty
                    End If
                End If
            Else
                refFullFileName = String.Empty
            End If

            Dim shortName As String = LayerService.BuildResultPath(refFullFileName)
            txtOutSinks.Text = shortName
            btnOkState()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
            ' Blanks the sinks box after an error, so a stale path cannot be submitted.
            txtOutSinks.Text = String.Empty
        End Try
    End Sub
End Class
