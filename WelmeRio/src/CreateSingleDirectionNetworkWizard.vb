' Builds a one-way network from a polyline layer, filling the wizard's controls first. The
' constructor opens the help page and loads polyline layers into cmbLay. Picking a layer, by
' browsing or typing, refills the cost, level and direction combos from that layer's fields. Every
' change to the layer or output path runs CheckReady, which turns Finish on or off. Finish reads
' the control texts as they stand and passes them to BuildSingleDirectionalNetwork.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App

''' <summary>
''' Wizard form that gathers an input line layer, an output network file path and four field names,
''' then builds a one-way network from them and reports the outcome in the shared result dialog.
''' </summary>
Public Class CreateSingleDirectionNetworkWizard
    ''' <summary>
    ''' Folder of the help pages; the same string is passed to CYVOVOOutRun when the network is
    ''' built.
    ''' </summary>
    Private appPath As String


    Public Sub New()
        ' "Help" is appended with no separator, so DirectoryPath must end with one for this to
        ' name a subfolder. The same path is later given to CYVOVOOutRun.
        appPath = App.AppContext.Workspace.Info.DirectoryPath & "Help"
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()


        ' Добавьте все функции инициализации после вызова InitializeComponent().
        Dim strPath As String = "file://" & appPath & "\CreateSingleDirectionNetworkWizard.htm"
        helpBrowser.Navigate(strPath)
        ' Must be filled before LayersLoadCmbLay, which hands this list to LayerService.LoadLayers
        ' to pick which layers are offered.
        allowedGeoTypes = New List(Of GeoType)()
        allowedGeoTypes.Add(GeoType.Polyline)
        labMessage.Text = ""
        LayersLoadCmbLay()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As ValbeLix = New ValbeLix()
            Dim path As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(path)

            ' Only items whose geometry is polyline are shown in the dialog.
            fileDialog.Filter = New Predicate(Of FileItem)(AddressOf onlyLinesFilter)
            fileDialog.ShowDialog()

            Dim rsItm As GeoFileItem = fileDialog.GeoFileItem
            ' With no item chosen, the saved path, the proposed output and the combos stay as they
            ' were.
            If rsItm Is Nothing Then Return
            Dim rsName As String = rsItm.FullFeatureName
            ' A shapefile's own path is remembered as the next start point. Any other source
            ' remembers its folder and proposes a sibling network file, e.g. C:\data\roads.tab gives
            ' C:\data\roads.mdb.
            If rsItm.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = rsItm.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(rsItm.FullFileName)
                txtResult.Text = IO.Path.ChangeExtension(rsItm.FullFileName, ".mdb")
            End If

            ' The name is appended even if it is already listed, so picking the same layer twice
            ' leaves two entries. Selecting it changes cmbLay.Text, which raises
            ' cmbLay_TextChanged; the explicit fills below also cover a selection whose text did
            ' not change.
            cmbLay.Items.Add(rsName)
            Dim num As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = num


            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbCostsField, cmbLay.Text)
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromLevelField, cmbLay.Text)
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToLevelField, cmbLay.Text)
            ' DirectionDefault is placed in the direction combo as the choice for no direction
            ' field.
            ComboBoxHelper.FillDirectionsField(cmbDirField, cmbLay.Text, DirectionDefault)
            CheckReady()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Predicate handed to the layer dialog: keeps an item only if its geometry type is Polyline.
    ''' </summary>
    Private Function onlyLinesFilter(ByVal fi As FileItem) As Boolean
        Return (fi.GeoItem.GeoType = GeoType.Polyline)
    End Function

    Private Function onlyFCandFileGDB(ByVal fi As FileItem) As Boolean
        Return (fi.GeoItem.FileType = GeoFileType.Shapefile) Or (fi.GeoItem.FileType = GeoFileType.FileGDB)
    End Function


    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output file is only asked for once an input layer is chosen.
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox("Не выбран входной слой", vbOKOnly, "Error")
                Return
            End If

            Dim res1 As DialogResult


            Dim path As String = AppGlobals.Settings.outputDialogPath
            Dim sfd As New SaveFileDialog() With {
                .Filter = "Network (*.mdb)|*.mdb|All files (*.*)|*.*",
                .DefaultExt = ".mdb",
                .CheckPathExists = True,
                .InitialDirectory = path,
                .FilterIndex = 0,
                .OverwritePrompt = True,
                .Title = "Save file"
            }


            If (sfd.ShowDialog() = DialogResult.OK) Then
                res1 = DialogResult.OK
                Dim name As String = sfd.FileName
                ' The chosen folder becomes the start folder of the next save dialog.
                AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(sfd.FileName)
            Else
                res1 = DialogResult.Cancel
            End If

            If (res1 = DialogResult.Cancel) Then
                ' Clearing the text raises txtResult_TextChanged, so Finish is disabled before the
                ' explicit CheckReady call.
                txtResult.Text = String.Empty
            Else
                txtResult.Text = sfd.FileName
            End If

            CheckReady()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            ' After a failure the output path is cleared so Finish cannot run with a half-set
            ' path.
            txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' A return code of 0 counts as success; any other value reports an error and clears
        ' ResultStore.ResultPath.
        Dim ow As AlneRix.CYVOVOOutRun
        ow = New CYVOVOOutRun(True, appPath)

        Dim inLayer As String = cmbLay.Text
        Dim outLayer As String = txtResult.Text
        ' When no direction field is chosen this holds the text of DirectionDefault, not an empty
        ' string.
        Dim dirLayer As String = cmbDirField.Text
        Dim fromLayer As String = cmbFromLevelField.Text
        Dim toLayer As String = cmbToLevelField.Text
        Dim costField As String = cmbCostsField.Text

        Dim res As Integer = ow.BuildSingleDirectionalNetwork(inLayer, outLayer, dirLayer, fromLayer, toLayer, costField)
        If (res = 0) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("text_process_complete")
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("text_error")
        End If

        ' The shared result dialog is placed at the wizard's top-left corner and given the
        ' wizard's owner; ShowDialog blocks until it closes, then the wizard closes.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Runs on both typed and selected changes, so the field combos always follow the current layer
    ''' text.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbCostsField, cmbLay.Text)
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromLevelField, cmbLay.Text)
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToLevelField, cmbLay.Text)

        ComboBoxHelper.FillDirectionsField(cmbDirField, cmbLay.Text, DirectionDefault)
        CheckReady()

    End Sub


    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckReady()

    End Sub

    ''' <summary>
    ''' Enables Finish from the input layer and a non-empty output path; the field choices are not
    ''' checked here.
    ''' </summary>
    Private Sub CheckReady()
        Dim lName As String = cmbLay.Text

        ' A name of only spaces counts as no layer.
        If (Trim(lName).Length = 0) Then
            labMessage.Text = StringLoader.GetString("text_select_layer")
            cmdFinish.Enabled = False
        Else
            Dim layerName As String = lName
            Dim lineType As String = GeoType.Polyline.ToString()
            ' The layer name is checked with PathValidator against the polyline type; a name that
            ' fails leaves Finish disabled with the route message.
            If (Not PathValidator.IsValidPath(layerName, lineType)) Then
                labMessage.Text = StringLoader.GetString("text_layer_without_route")
                cmdFinish.Enabled = False
            ElseIf (Trim(txtResult.Text).Length = 0) Then
                labMessage.Text = ""
                cmdFinish.Enabled = False
            Else
                labMessage.Text = ""
                cmdFinish.Enabled = True
            End If
        End If
    End Sub

    Private allowedGeoTypes As List(Of GeoType)

    ' The first entry of the direction field list: no field (every line two-way).
    Private Const DirectionDefault As String = "DirectionDefault"

    Private Sub LayersLoadCmbLay()
        Dim found As Collection = New Collection()

        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to
            ' Count.
            found = LayerService.LoadLayers(allowedGeoTypes)

            If (Not found Is Nothing) Then
                If found.Count > 0 Then
                    Dim count As Integer = found.Count

                    For i As Integer = 1 To count
                        cmbLay.Items.Add(found(i))
                    Next
                End If
            End If

        Catch ex As Exception
            ' On an exception the layers already added stay in the combo.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
