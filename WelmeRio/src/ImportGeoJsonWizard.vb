' A wizard form that imports a GeoJSON source into a chosen output path. The constructor loads the
' help page, fills the shape list with four field names and fills the layer list from
' LayerService. The input comes from the layer list or an open-file dialog, and the output comes
' from a save dialog checked by PathValidator and LayerService. Each change to either value
' re-runs CheckFinishButton, which gates the Finish button. Finish runs the import, shows the
' shared result dialog at the wizard's position, then closes and disposes the wizard.
Imports System.IO
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class ImportGeoJsonWizard

    ''' <summary>
    ''' Joined by plain concatenation, so no separator is inserted between DirectoryPath and
    ''' "Help\".
    ''' </summary>
    Private pathHelp As String = App.AppContext.Workspace.Info.DirectoryPath & "Help\"
    Private geotypes As List(Of GeoType)
    Private geosubtypes As List(Of GeoType)

    Public Sub New()
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim helpFile As String = My.Resources.hbfImportGeoJson

        Dim strServer As String = My.Resources.srvHtmlHelpBegin
        ' The help address is the server prefix, the help folder and the help file name joined
        ' with no separators added.
        Dim strWebHelp As String = strServer & pathHelp & helpFile

        helpBrowser.Navigate(strWebHelp)

        ' The text of the selected entry, not its index, is what cmdFinish_Click passes to the
        ' import.
        cmbShape.Items.Add(My.Resources.fldRusName) '0
        cmbShape.Items.Add(My.Resources.fldMskName) '1
        cmbShape.Items.Add(My.Resources.fldNskName) '2
        cmbShape.Items.Add(My.Resources.fldGSName) '3

        ' The default is chosen by text, which selects the fourth entry.
        cmbShape.Text = My.Resources.fldGSName
        labMessage.Text = ""

        ' Runs after InitializeComponent because it adds items to cmbLay.
        FillCombos()
    End Sub

    Private Sub FillCombos()
        Dim rList As New Collection

        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to
            ' Count. A Nothing or empty result leaves the list unchanged. An exception is shown in
            ' a message box and construction still completes.
            rList = LayerService.LoadLayers(geotypes)
            If rList IsNot Nothing Then
                If rList.Count > 0 Then
                    For i As Integer = 1 To rList.Count
                        cmbLay.Items.Add(rList(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputlayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            fileOpenDialog.Title = My.Resources.frmChoiceCatalogFile
            fileOpenDialog.Filter = My.Resources.frmFileTypeGeoJSON

            ' Clearing FileName stops the previous choice being preselected, and the folder last
            ' used is restored from settings.
            fileOpenDialog.FileName = ""
            fileOpenDialog.InitialDirectory = AppGlobals.Settings.inputFilePath

            If (fileOpenDialog.ShowDialog() = DialogResult.OK) Then
                Dim filePath As String = fileOpenDialog.FileName

                ' The picked file is appended and selected, so it becomes cmbLay.Text. Picking the
                ' same file twice adds it twice.
                cmbLay.Items.Add(filePath)
                Me.cmbLay.SelectedIndex = cmbLay.Items.Count - 1

                'save dialog path
                AppGlobals.Settings.inputFilePath = System.IO.Path.GetDirectoryName(filePath)

            Else
                ' Cancelling clears the input, which leaves Finish disabled.
                Me.cmbLay.Text = String.Empty
            End If

            CheckFinishButton()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function ImportFileFilter(ByVal fi As FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Vector Or fi.GeoItem.GeoType = GeoType.Vector Or fi.GeoItem.GeoType = GeoType.Vector Or fi.GeoItem.GeoType = GeoType.Text
    End Function

    Private Function GeojsonFilter(ByVal fi As FileItem) As Boolean
        ' Only GeoJSON file items are offered by the save dialog.
        Return fi.GeoItem.FileType = GeoFileType.GeoJSON Or fi.GeoItem.FileType = GeoFileType.GeoJSON
    End Function

    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click

        Try
            ' The output is chosen only after an input is set.
            If cmbLay.Text = String.Empty Then
                Dim rez = MsgBox(My.Resources.msgInfImportGeoJSON, vbOKOnly, My.Resources.resInfoCap)
                Exit Sub
            End If

            Dim saveLayPath As String
            Dim geodB As GeoFileItem
            Dim eFD As New ValbeLix()
            Dim dialogPath = AppGlobals.Settings.outputDialogPath
            eFD.SetPath(dialogPath)
            eFD.Filter = AddressOf GeojsonFilter

            geodB = eFD.Save()

            If geodB IsNot Nothing Then
                ' For GeoJSON the feature name becomes the output path and the full file name is
                ' remembered. Other types use the file name and remember its directory.
                If geodB.FileType = GeoFileType.GeoJSON Then
                    saveLayPath = geodB.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = geodB.FullFileName
                Else
                    saveLayPath = geodB.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(saveLayPath)
                End If

                Dim file As String = saveLayPath
                Dim fileTitle = My.Resources.fdrGeoJson
                Dim rez As Boolean = PathValidator.IsValidPath(file, fileTitle)


                ' The layer file is checked only when the path passes validation. A failed check
                ' reports the error and clears the path.
                If rez Then
                    Dim rezcreate As Boolean = LayerService.IsLayerFileValid(saveLayPath)
                    If Not rezcreate Then
                        MsgBox(My.Resources.msgErrorLayerCreating & saveLayPath)
                        saveLayPath = String.Empty
                    End If
                End If

            Else
                saveLayPath = String.Empty
            End If

            ' Setting txtResult raises TextChanged, which also re-runs CheckFinishButton.
            Dim result As String = LayerService.BuildResultPath(saveLayPath)
            Me.txtResult.Text = result

            CheckFinishButton()

        Catch ex As Exception
            Dim rez = MsgBox(ex.Message)
            ' Clearing the output disables Finish through the TextChanged handler.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim etrn As New AlneRix.CYVOVOOutRun(True, My.Resources.resProgressCap)
        Dim src As String = cmbLay.Text
        Dim dest As String = txtResult.Text
        Dim reserve As String = ""
        Dim shape As String = cmbShape.Text

        ' Zero means success. Any other code clears ResultStore.ResultPath and shows the problem
        ' text.
        Dim resImport As Integer = etrn.ImportFromGeoJson(src, dest, shape)

        '-----------результат------------------------
        If resImport = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.rezOK
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.rezProblem
        End If
        ' A Manual start position is needed for Left and Top to take effect, so the dialog opens
        ' over the wizard.
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        ' The dialog is modal, so the wizard closes only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        'кнопка "Закрыть"
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        CheckFinishButton()
    End Sub

    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        CheckFinishButton()
    End Sub

    ''' <summary>
    ''' Runs three checks in order, and the first to fail sets its message and disables Finish. For
    ''' example, an input path that does not exist on disk shows msgUnknowLayer even when an output
    ''' is set. The output is only checked for being non-blank, not for existing.
    ''' </summary>
    Private Sub CheckFinishButton()
        Dim inFilePath As String = cmbLay.Text

        If (Trim(inFilePath).Length = 0) Then
            Me.labMessage.Text = My.Resources.msgChoiceLayer
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not IO.File.Exists(inFilePath) Then
            Me.labMessage.Text = My.Resources.msgUnknowLayer
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outFilePath As String = Me.txtResult.Text
        If (Trim(outFilePath).Length = 0) Then
            Me.labMessage.Text = My.Resources.msgUnknowLayerQEST
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub


End Class
