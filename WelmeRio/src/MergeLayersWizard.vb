' A wizard form that merges a reference layer into an input layer of the same geometry type and
' writes the result to a chosen output layer. At construction, both combos are filled from layers
' loaded by LayerService. Browse buttons add further files picked in a filtered dialog. Every
' change to the input, reference or result text runs activate_finish, which checks the inputs in a
' fixed order and enables Finish only when all checks pass. That check also records the input
' layer's geometry type, which the reference dialog's filter and the type comparison rely on.
' Finish calls MergeLayers, stores or clears the result path according to its return code, shows
' the shared result dialog and closes the wizard.
Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class MergeLayersWizard
    ''' <summary>
    ''' Full path of the help page, built in New from the workspace directory.
    ''' </summary>
    Dim hrefstring$
    ''' <summary>
    ''' Geometry types passed to LoadLayers to fill the input combo.
    ''' </summary>
    Private inputLayerTypes As List(Of GeoType)
    ''' <summary>
    ''' Geometry types for the reference combo; it holds the same four types as the input list.
    ''' </summary>
    Private refLayerTypes As List(Of GeoType)
    ''' <summary>
    ''' Geometry type string of the current input layer. It stays empty until activate_finish reads
    ''' it from a valid input layer.
    ''' </summary>
    Private inputGeoType$
    ' The help page's address: the scheme before the page, and its anchor (unknown; its own name).
    Private Const navigate_file As String = "file://"
    Private Const inst_Path As String = "inst_Path"

    Public Sub New()

        hrefstring = App.AppContext.Workspace.Info.DirectoryPath & "gid_UnionLayers.htm"
        InitializeComponent()
        Dim nb As String = navigate_file & hrefstring & inst_Path
        ' Navigation comes after InitializeComponent because helpBrowser only exists once the
        ' designer code has run.
        helpBrowser.Navigate(nb)
        'Наполадим комбоБоксы
        inputLayerTypes = New List(Of GeoType)
        inputLayerTypes.Add(GeoType.Point)
        inputLayerTypes.Add(GeoType.Polyline)
        inputLayerTypes.Add(GeoType.Polygon)
        inputLayerTypes.Add(GeoType.Text)
        refLayerTypes = New List(Of GeoType)
        refLayerTypes.Add(GeoType.Point)
        refLayerTypes.Add(GeoType.Polyline)
        refLayerTypes.Add(GeoType.Polygon)
        refLayerTypes.Add(GeoType.Text)
        labMessage.Text = ""
        ' While this is empty, IncludeMergFiles rejects every file, so the reference dialog shows
        ' nothing until an input layer has passed validation.
        inputGeoType = String.Empty
        ' Called last, after both type lists exist, because the fill methods read them.
        FillWizardCombosLayers()
        FillWizardCombosResultsLayers()
    End Sub
    Private Sub FillWizardCombosLayers()
        Dim colLayers As New Collection
        Try
            colLayers = LayerService.LoadLayers(inputLayerTypes)
            If Not colLayers Is Nothing Then
                If colLayers.Count > 0 Then
                    ' LoadLayers returns a VB Collection, which is 1-based, hence 1 To Count. A
                    ' Nothing or empty result leaves the combo as it is, and an exception is shown
                    ' without stopping construction.
                    For hLayer As Integer = 1 To colLayers.Count
                        cmbLay.Items.Add(colLayers(hLayer))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FillWizardCombosResultsLayers()
        Dim colLayers As New Collection
        Try
            ' Same as FillWizardCombosLayers, but with refLayerTypes and the reference combo.
            colLayers = LayerService.LoadLayers(refLayerTypes)
            If Not colLayers Is Nothing Then
                If colLayers.Count > 0 Then
                    For hLayer As Integer = 1 To colLayers.Count
                        cmbRefLay.Items.Add(colLayers(hLayer))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        'Диалог выбора входного слоя 
        Try
            Dim feName$
            Dim dia = New ValbeLix()
            Dim pathName = AppGlobals.Settings.inputDialogPath
            dia.SetPath(pathName)
            ' The dialog opens at the last remembered input path and lists only point, line,
            ' polygon or text layers.
            dia.Filter = AddressOf IncludeVectorFiles
            dia.ShowDialog()
            Dim item = dia.GeoFileItem
            ' If the dialog returns no item, the combo and the remembered path stay unchanged.
            If item Is Nothing Then Exit Sub
            feName = item.FullFeatureName
            ' For MapInfo, the full file name is remembered as the next start path; for other
            ' formats, only its folder is.
            If item.FileType = GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
            End If
            ' The name is appended even if the combo already lists it. Selecting the new last
            ' entry changes the combo text, which clears the reference layer through
            ' iComboInputLayer_TextChanged.
            Dim myIndexInp = cmbLay.Items.Add(feName)
            Dim myIndx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = myIndx
            activate_finish()
        Catch exx As Exception
            MsgBox(exx.Message)
        End Try
    End Sub
    Private Function IncludeVectorFiles(ByVal item As FileItem) As Boolean
        ' Keeps items whose geometry is point, polyline, polygon or text, and hides everything
        ' else.
        Return (item.GeoItem.GeoType = GeoType.Point) _
            Or (item.GeoItem.GeoType = GeoType.Polyline) _
            Or (item.GeoItem.GeoType = GeoType.Polygon) _
            Or (item.GeoItem.GeoType = GeoType.Text)
    End Function
    Private Function IncludeVectorFilesAllGeoTypes(ByVal item As FileItem) As Boolean
        ' Filters by file format only, MapInfo or Shapefile, whatever the geometry.
        Return (item.GeoItem.FileType = GeoFileType.MapInfo) _
            Or (item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' The output cannot be chosen before an input layer is named.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringLoader.GetString("errOpenInputLayer"), , StringLoader.GetString("errTitleInsufficientData"))
                Exit Sub
            End If

            Dim feName$
            Dim diag1 = New ValbeLix()
            Dim pathName = AppGlobals.Settings.outputDialogPath
            diag1.SetPath(pathName)
            diag1.Filter = AddressOf IncludeVectorFilesAllGeoTypes
            ' Save returns Nothing when cancelled, which leads to an empty feName below.
            Dim item1 = diag1.Save()
            If Not item1 Is Nothing Then
                ' MapInfo output uses the feature name and remembers the full file; other formats
                ' use the full file name and remember its folder.
                If item1.FileType = GeoFileType.MapInfo Then
                    feName = item1.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = item1.FullFileName
                Else
                    feName = item1.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(item1.FullFileName)
                End If
                ' Only a name that passes the .tab path check goes to IsLayerFileValid. A False
                ' result warns the user and blanks the name; names failing the path check pass
                ' through unchanged.
                Dim checkRezZ = PathValidator.IsValidPath(feName, ".tab")
                If checkRezZ Then
                    Dim checkRez As Boolean = LayerService.IsLayerFileValid(feName)
                    If Not checkRez Then
                        MsgBox(StringLoader.GetString("msgRecordExists") & feName)
                        feName = String.Empty
                    End If
                End If
            Else
                feName = String.Empty
            End If
            Dim labResult = LayerService.BuildResultPath(feName)
            ' Setting the text raises txtResult_TextChanged, so activate_finish runs here and
            ' again on the next line.
            txtResult.Text = labResult
            activate_finish()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Blanking the result makes activate_finish disable Finish with the no-result message.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim run As New CYVOVOOutRun(True, StringLoader.GetString("processing"))
        Dim inputLayer$ = cmbLay.Text
        Dim layToAddIn$ = cmbRefLay.Text
        Dim resultLayer = txtResult.Text
        Dim isAll As Boolean = chkAllAtt.Checked
        ' Merges using the combo texts and the result path, with isAll taken from the
        ' all-attributes checkbox.
        Dim res = run.MergeLayers(inputLayer, layToAddIn, resultLayer, isAll)
        ' Zero saves the result path and shows the success text; any other value clears ResultPath
        ' and shows the other message.
        If res = 0 Then
            ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("messageOperComplete0")
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("messageOperComplete1")
        End If
        ' The shared result dialog opens modally at this form's top-left, with the same owner. The
        ' wizard closes and is disposed only after that dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Closes without running the merge.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selection changes need no handling here; the TextChanged handler reacts instead.
    ''' </summary>
    Private Sub iComboInputLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Return
    End Sub
    Private Sub iComboInputLayer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' A new input may have a different geometry, so the reference choice is cleared. That
        ' clear also triggers cmbRefLay_TextChanged.
        cmbRefLay.Text = ""
        activate_finish()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        activate_finish()
    End Sub
    ''' <summary>
    ''' Checks, in order: input not blank, input a valid .tab path (then reads its type), output not
    ''' blank, reference not blank, reference a valid .tab path, and both types equal. The first
    ''' failure sets labMessage, disables Finish and returns. For example, with an input set and a
    ''' blank output, the message is errNoResultMap even if the reference is also missing.
    ''' </summary>
    Private Sub activate_finish()

        Dim inputLayer$ = cmbLay.Text
        ' Trim makes a whitespace-only name count as empty.
        Dim tLenInput = Trim$(inputLayer).Length
        If tLenInput = 0 Then
            labMessage.Text = StringLoader.GetString("errNoInputLayerDesign")
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not PathValidator.IsValidPath(inputLayer, ".tab") Then
            labMessage.Text = StringLoader.GetString("errGroupOutputLayerExists1")
            cmdFinish.Enabled = False
            Exit Sub
        Else
            ' inputGeoType is set only here, from the input layer. IncludeMergFiles and the type
            ' check below both depend on it.
            inputGeoType = LayerService.GetLayerGeoType(inputLayer)
        End If

        Dim ouputLayer$ = txtResult.Text
        Dim tLenOutput = Trim$(ouputLayer).Length
        If tLenOutput = 0 Then
            labMessage.Text = StringLoader.GetString("errNoResultMap")
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim inputLayer2$ = cmbRefLay.Text
        Dim tLenInput22 = Trim$(cmbRefLay.Text).Length
        If tLenInput22 = 0 Then
            labMessage.Text = StringLoader.GetString("errNoresultLayerDesign")
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(inputLayer2, ".tab") Then
            labMessage.Text = StringLoader.GetString("errNoresultLayerExists1")
            cmdFinish.Enabled = False
            Exit Sub
        Else
            Dim refGeoType = LayerService.GetLayerGeoType(inputLayer2)
            ' The two geometry types are compared as the strings GetLayerGeoType returns.
            If refGeoType <> inputGeoType Then
                labMessage.Text = StringLoader.GetString("errLayerTypeDiff")
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim feName$
            Dim dia = New ValbeLix()
            ' The reference dialog shares inputDialogPath with the input browse button, so each
            ' one moves the other's start folder.
            Dim pathName = AppGlobals.Settings.inputDialogPath
            dia.SetPath(pathName)
            ' This filter depends on inputGeoType, so only layers with the input's geometry are
            ' offered.
            dia.Filter = AddressOf IncludeMergFiles
            dia.ShowDialog()
            Dim item = dia.GeoFileItem
            If item Is Nothing Then Exit Sub
            feName = item.FullFeatureName
            If item.FileType = GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
            End If
            ' As with the input combo, selecting the appended entry changes the text and reruns
            ' activate_finish through cmbRefLay_TextChanged.
            Dim myIndexInp = cmbRefLay.Items.Add(feName)
            Dim myIndx As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = myIndx
            activate_finish()
        Catch exx As Exception
            MsgBox(exx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the stored type string to a GeoType and accepts only files of that geometry.
    ''' </summary>
    Private Function IncludeMergFiles(ByVal item As FileItem) As Boolean
        If inputGeoType = String.Empty Then Return False
        ' inputGeoType must equal one of these resource strings exactly. Any other value filters out
        ' every file.
        If inputGeoType = StringLoader.GetString("supPoint") Then Return item.GeoItem.GeoType = GeoType.Point
        If inputGeoType = StringLoader.GetString("supLine") Then Return item.GeoItem.GeoType = GeoType.Polyline
        If inputGeoType = StringLoader.GetString("supPolygon") Then Return item.GeoItem.GeoType = GeoType.Polygon
        If inputGeoType = StringLoader.GetString("supText") Then Return item.GeoItem.GeoType = GeoType.Text
        Return False
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged

        ' Runs on every reference text change, including the clear made when the input layer
        ' changes.
        activate_finish()

    End Sub
End Class
