' A Windows Forms wizard that collects an input polygon layer, a reference polygon layer and an
' output location, runs an advanced merge on them, and reports the outcome through the shared
' result dialog. On construction, both combo boxes are filled with polygon layers from
' LayerService. The browse buttons can append more layers picked through ValbeLix dialogs filtered
' to polygons. Any change to the input text, reference text or result path reruns CheckInputs,
' which enables the finish button only when all three are filled and both layer paths pass
' PathValidator. The last-used dialog folders are kept in AppGlobals.Settings so that later
' dialogs open there.
Imports GeoCore
Imports GeoCore.Tools
Imports App


Public Class AdvancedMergeWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is already set when New
    ''' navigates the help browser to it.
    ''' </summary>
    Private helpPath As String = AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers for each combo; the constructor puts only
    ''' Polygon in each list.
    ''' </summary>
    Private inputGeoTypes As List(Of GeoType)
    Private referenceGeoTypes As List(Of GeoType)
    ''' <summary>
    ''' Holds the geometry type string that CheckInputs last read for the input layer; it starts
    ''' empty.
    ''' </summary>
    Private layerInfo As String

    Public Sub New()
        ' InitializeComponent must come first because every later line touches designer controls.
        Me.InitializeComponent()
        Me.helpBrowser.Navigate(StringTable.Lookup(26263) + Me.helpPath + StringTable.Lookup(88833))
        Me.inputGeoTypes = New List(Of GeoType)

        Me.inputGeoTypes.Add(GeoType.Polygon)
        Me.referenceGeoTypes = New List(Of GeoType)

        Me.referenceGeoTypes.Add(GeoType.Polygon)
        Me.labMessage.Text = ""
        layerInfo = String.Empty
        LoadInputLayers()
        LoadReferenceLayers()

    End Sub

    ''' <summary>
    ''' Fills cmbLay with the layers LayerService returns for inputGeoTypes; a Nothing or empty
    ''' collection adds nothing.
    ''' </summary>
    Private Sub LoadInputLayers()

        Dim lc_res As New Collection

        ' Any exception is shown in a message box. The combo keeps whatever items were added
        ' before the failure, or none.
        Try
            lc_res = LayerService.LoadLayers(Me.inputGeoTypes)
            If lc_res Is Nothing = False Then
                If lc_res.Count > 0 Then

                    Dim count = lc_res.Count
                    ' A VB Collection is one-based, so three layers are read as items 1, 2 and 3.
                    For kounter = 1 To count

                        Me.cmbLay.Items.Add(lc_res.Item(kounter))

                    Next


                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message)


        End Try


    End Sub

    ''' <summary>
    ''' Mirrors LoadInputLayers but fills cmbRefLay from referenceGeoTypes, with the same message
    ''' box on failure.
    ''' </summary>
    Private Sub LoadReferenceLayers()

        Dim lc_res As New Collection

        Try
            lc_res = LayerService.LoadLayers(Me.referenceGeoTypes)
            If lc_res Is Nothing = False Then
                If lc_res.Count > 0 Then

                    Dim count = lc_res.Count
                    For kounter = 1 To count

                        Me.cmbRefLay.Items.Add(lc_res.Item(kounter))

                    Next


                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message)


        End Try
    End Sub

    ''' <summary>
    ''' Opens a ValbeLix dialog at the remembered input folder, showing only polygons, and appends
    ''' the picked feature to cmbLay; if no item comes back, nothing changes.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            Dim lc_string As String


            Dim myDlgInput As New ValbeLix
            Dim tpath As String = AppGlobals.Settings.inputDialogPath
            myDlgInput.SetPath(tpath)
            myDlgInput.Filter = AddressOf InputLayerFilter

            myDlgInput.ShowDialog()

            Dim lc_GeoItem As GeoFileItem = myDlgInput.GeoFileItem

            If lc_GeoItem Is Nothing = True Then

                Exit Sub

            End If
            lc_string = lc_GeoItem.FullFeatureName
            ' For a FileGDB item the full file name itself becomes the next start path; for other
            ' types only its directory does.
            If lc_GeoItem.FileType = GeoFileType.FileGDB Then

                AppGlobals.Settings.inputDialogPath = lc_GeoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(lc_GeoItem.FullFileName)
            End If

            Dim chosenIndex As Integer = Me.cmbLay.Items.Add(lc_string)
            chosenIndex = (Me.cmbLay.Items.Count() - 1)
            ' Selecting the appended entry changes cmbLay's text, which fires cmbLay_TextChanged
            ' and clears the reference text, so a reference must be chosen again after a new
            ' input.
            Me.cmbLay.SelectedIndex = chosenIndex

            CheckInputs()
            Exit Sub

        Catch ex As Exception

            MsgBox(ex.Message)


        End Try

    End Sub
    ''' <summary>
    ''' Dialog filter for the input browser: only items whose GeoType is Polygon are accepted.
    ''' </summary>
    Private Function InputLayerFilter(ByVal item As FileItem) As Boolean

        If item.GeoItem.GeoType = GeoType.Polygon Then Return True

        Return False
    End Function


    ''' <summary>
    ''' Save-dialog filter that accepts only file geodatabase items.
    ''' </summary>
    Private Function OutputFileFilter(ByVal item As FileItem) As Boolean

        If (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.FileGDB) Then Return True

        Return False

    End Function
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        'Risultati del merge
        Try
            ' No output can be chosen until an input layer is named.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim myDlgOut As New ValbeLix
            Dim lcOutFileName As String
            Dim tpath As String = AppGlobals.Settings.outputDialogPath

            myDlgOut.SetPath(tpath)

            myDlgOut.Filter = AddressOf OutputFileFilter

            Dim myGeoItem As GeoFileItem = myDlgOut.Save()
            If myGeoItem Is Nothing = False Then
                ' Inside a file geodatabase the output is the feature name and the geodatabase
                ' path is remembered; otherwise the file name is used and its folder is
                ' remembered.
                If myGeoItem.FileType = GeoFileType.FileGDB Then
                    lcOutFileName = myGeoItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = myGeoItem.FullFileName
                Else
                    lcOutFileName = myGeoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(myGeoItem.FullFileName)
                End If

                Dim isSingle As Boolean
                ' Only names that PathValidator accepts are checked by IsLayerFileValid; a failure
                ' shows a message and blanks the name.
                isSingle = PathValidator.IsValidPath(lcOutFileName, StringTable.Lookup(1586))


                If isSingle Then
                    Dim ret As Boolean = LayerService.IsLayerFileValid(lcOutFileName)
                    If ret = False Then
                        MsgBox(StringTable.Lookup(45431) + lcOutFileName)
                        lcOutFileName = String.Empty
                    End If

                End If

            Else
                lcOutFileName = String.Empty
            End If

            Dim res As String
            ' The name, possibly empty, always passes through BuildResultPath. Writing it to
            ' txtResult fires txtResult_TextChanged, and CheckInputs is then called once more.
            res = LayerService.BuildResultPath(lcOutFileName)
            Me.txtResult.Text = res
            CheckInputs()

            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result box means the output is empty, so CheckInputs cannot enable
            ' finish.
            Me.txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        ' The merge operator is created before validation, whether or not the merge runs.
        Dim lc_operator As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim l_input As String = Me.cmbLay.Text
        Dim reference As String = Me.cmbRefLay.Text
        Dim l_output As String = Me.txtResult.Text
        Dim outmessage As String = ""
        ' When CheckLayerSelection fails, it supplies outmessage; the shared result dialog shows
        ' it, and the wizard closes without merging.
        Dim check = InputValidator.CheckLayerSelection(l_input, outmessage, reference)

        If Not check Then

            AppContext.MainForms.ResultDialog.labRes.Text = outmessage
            ' Manual start position is needed for Left and Top to take effect, placing the dialog
            ' at the wizard's corner. The owner is the wizard's owner because the wizard closes
            ' next.
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner

            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        Dim lx_keepall As Boolean = Me.chkAllAtt.Checked
        ' The default equals the opLow value, so the priority stays at it if no option button is
        ' checked.
        Dim lx_Priority As String = StringTable.Lookup(88755)
        If opErase.Checked Then
            lx_Priority = StringTable.Lookup(28508)
        ElseIf opLow.Checked Then
            lx_Priority = StringTable.Lookup(88755)
        ElseIf opSame.Checked Then
            lx_Priority = StringTable.Lookup(88816)
        ElseIf opHigh.Checked Then
            lx_Priority = StringTable.Lookup(75359)
        End If
        Dim lx_force As Boolean = chkForce.Checked
        ' AdvancedMerge returns an integer, and only zero is treated as success.
        Dim l_OutRes As Integer = lc_operator.AdvancedMerge(l_input, reference, l_output, lx_Priority, lx_keepall, lx_force)
        If l_OutRes = 0 Then
            ResultStore.SaveResultPath(l_output)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)

        Else

            ' On failure the stored result path and the result box are both cleared so that no
            ' stale output is kept.
            ResultStore.ResultPath = ""
            Me.txtResult.Text = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner

        AppContext.MainForms.ResultDialog.ShowDialog()
        ' ShowDialog is modal, so the wizard closes only after the user dismisses the result
        ' dialog.
        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Closes without running the merge or changing any stored paths.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Return

    End Sub
    ''' <summary>
    ''' Any change to the input text clears the reference text. That change raises
    ''' cmbRefLay_TextChanged, so CheckInputs runs from there as well as here.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged

        Me.cmbRefLay.Text = ""
        CheckInputs()

    End Sub


    ''' <summary>
    ''' Editing or setting the output path re-evaluates whether finish can be enabled.
    ''' </summary>
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged

        CheckInputs()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input not blank, input path valid, output not blank, reference
    ''' not blank, reference path valid. The first failure sets its message, disables finish and
    ''' returns. For example, with a valid input and an empty output, message 45796 shows whatever
    ''' the reference holds.
    ''' </summary>
    Private Sub CheckInputs()

        Dim lc_oper As String = Me.cmbLay.Text
        Dim res As Boolean

        If Trim(lc_oper).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        Else
            res = PathValidator.IsValidPath(lc_oper, StringTable.Lookup(1586))
            If res = False Then
                Me.labMessage.Text = StringTable.Lookup(45737)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If

            ' layerInfo is refreshed only after the input path passes validation, before the
            ' output is checked.
            layerInfo = LayerService.GetLayerGeoType(lc_oper)

            Dim lc_out As String = Me.txtResult.Text

            If Trim(lc_out).Length = 0 Then
                Me.labMessage.Text = StringTable.Lookup(45796)
                Me.cmdFinish.Enabled = False
                Exit Sub

            End If

            Dim lc_ref = Me.cmbRefLay.Text

            If Trim(Me.cmbRefLay.Text).Length = 0 Then
                Me.labMessage.Text = StringTable.Lookup(88453)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If

            ' The reference path must pass the same PathValidator rule as the input.
            res = PathValidator.IsValidPath(lc_ref, StringTable.Lookup(1586))
            If res = False Then
                Me.labMessage.Text = StringTable.Lookup(88504)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If

            ' Finish is enabled only when every check above has passed, and the message is then
            ' cleared.
            Me.labMessage.Text = ""
            Me.cmdFinish.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Works like cmdInputLayer_Click but fills cmbRefLay. It shares inputDialogPath, so both
    ''' browse buttons open at the same remembered folder, and the input selection is left
    ''' untouched.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click

        Try

            Dim lc_string As String


            Dim myDlgInput As New ValbeLix
            Dim tpath As String = AppGlobals.Settings.inputDialogPath
            myDlgInput.SetPath(tpath)
            myDlgInput.Filter = AddressOf ReferenceLayerFilter
            myDlgInput.ShowDialog()

            Dim lc_GeoItem As GeoFileItem = myDlgInput.GeoFileItem

            If lc_GeoItem Is Nothing = True Then

                Exit Sub

            End If

            lc_string = lc_GeoItem.FullFeatureName

            If lc_GeoItem.FileType = GeoFileType.FileGDB Then

                AppGlobals.Settings.inputDialogPath = lc_GeoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(lc_GeoItem.FullFileName)
            End If

            Me.cmbRefLay.Items.Add(lc_string)
            Dim chosenIndex As Integer
            chosenIndex = (Me.cmbRefLay.Items.Count() - 1)
            Me.cmbRefLay.SelectedIndex = chosenIndex

            CheckInputs()

            Exit Sub

        Catch ex As Exception

            MsgBox(ex.Message)


        End Try

    End Sub

    ''' <summary>
    ''' Reference layers are limited to polygons, like the input layers.
    ''' </summary>
    Private Function ReferenceLayerFilter(ByVal item As FileItem) As Boolean

        If item.GeoItem.GeoType = GeoType.Polygon Then Return True

        Return False
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Typing or selecting a reference layer re-evaluates the finish button.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged

        CheckInputs()
    End Sub
End Class
