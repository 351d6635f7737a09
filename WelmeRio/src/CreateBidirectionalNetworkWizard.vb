' A wizard form that collects a polyline layer, a direction field, from/to level fields, two cost
' fields and an .mdb result path, then hands them to BuildBidirectionalNetwork. The constructor
' opens the help page and loads the known polyline layers into cmbLay. Picking a layer, typing one
' or choosing an output file each refreshes the field lists or re-runs working_CheckValues, which
' alone decides whether Finish is enabled. Finish reports success or failure in the shared
' ResultDialog, placed over the wizard, then closes and disposes the wizard.
Imports GeoCore
Imports App

Public Class CreateBidirectionalNetworkWizard


#Region "wizard"

    ''' <summary>
    ''' Built when the form is constructed, so the workspace directory must already be available at
    ''' that point.
    ''' </summary>
    Dim startPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\help\helpfiles\IntroCBDN.htm"


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim tempString As String = "file://" & startPath & "#TOP"

        ' The "#TOP" anchor opens the help page at its top.
        helpBrowser.Navigate(tempString)

        ' Must be set before working_FillCmbLay, which passes this list to
        ' LayerService.LoadLayers.
        InputGeoTypes = New List(Of GeoType) From {GeoType.Polyline}

        labMessage.Text = ""

        working_FillCmbLay()

    End Sub
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            '' FIleDialog
            Dim ValbeLix As New Tools.ValbeLix()
            Dim path As String = AppGlobals.Settings.inputDialogPath
            ValbeLix.SetPath(path)
            ' Only polyline items are offered in the file browser.
            ValbeLix.Filter = AddressOf working_FilterGeoItemGeoTypes

            ValbeLix.ShowDialog()

            '' operation canceled?
            Dim selectedGeoFileItem As GeoFileItem = ValbeLix.GeoFileItem

            ' A cancelled dialog leaves GeoFileItem as Nothing, and nothing changes.
            If selectedGeoFileItem Is Nothing Then Exit Sub

            Dim selectedGeoItemName As String = selectedGeoFileItem.FullFeatureName

            ' For CSV the remembered input path is the file itself, not its folder, and the result
            ' box is left as it was; other types also propose a result beside the source with the
            ' extension swapped, e.g. C:\data\roads.shp gives C:\data\roads.mdb.
            If selectedGeoFileItem.FileType = GeoFileType.CSV Then
                AppGlobals.Settings.inputDialogPath = selectedGeoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(selectedGeoFileItem.FullFileName)
                txtResult.Text = System.IO.Path.ChangeExtension(selectedGeoFileItem.FullFileName, ".mdb")
            End If

            cmbLay.Items.Add(selectedGeoItemName)
            Dim index As Int32 = cmbLay.Items.Count - 1
            ' Selecting the new item changes cmbLay.Text, which can raise cmbLay_TextChanged and
            ' fill the same field lists before the explicit calls below.
            cmbLay.SelectedIndex = index

            ComboBoxHelper.FillDirectionsField(cmbDirectionField, cmbLay.Text, "Geo_Level")
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromLevelField, cmbLay.Text)
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToLevelField, cmbLay.Text)
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromToCostsField, cmbLay.Text)
            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToFromCostsField, cmbLay.Text)

            working_CheckValues()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Function working_FilterGeoItemGeoTypes(ByVal item As Tools.FileItem) As Boolean

        Return item.GeoItem.GeoType = GeoType.Polyline

    End Function


    ''' <summary>
    ''' Filter geo-data-sources by geo-feature-types or geo-file-types.
    ''' </summary>
    ''' <param name="item">Items stored in the file-system-tree .</param>
    Private Function working_FilterGeoItemFileTypes(ByVal item As Tools.FileItem) As Boolean

        Return item.GeoItem.FileType = GeoFileType.CSV Or item.GeoItem.FileType = GeoFileType.FileGDB

    End Function
    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click

        Try
            If cmbLay.Text = String.Empty Then
                ' The result dialog needs an input layer, so it refuses to open while cmbLay is
                ' blank.
                MsgBox(TR_ChooseInputLayerFirst, , TR_Error)
                Exit Sub
            End If

            Dim path As String = AppGlobals.Settings.outputDialogPath

            Dim saveFileDialog As New SaveFileDialog() With _
                                     {.Filter = "Geodatabase(*.mdb)|*.mdb", _
                        .DefaultExt = ".mdb", _
                        .CheckPathExists = True, _
                        .InitialDirectory = path, _
                        .FilterIndex = 0, _
                        .OverwritePrompt = True, _
                        .Title = TR_CreateBidirectionalNetworkWizard}

            Dim returnResult As String

            ' On cancel the result box is cleared, which raises txtResult_TextChanged and so
            ' disables Finish through working_CheckValues.
            If (saveFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                returnResult = saveFileDialog.FileName
                AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(saveFileDialog.FileName)
            Else
                returnResult = String.Empty
            End If
            txtResult.Text = returnResult

            working_CheckValues()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' An error also clears the result, keeping Finish disabled.
            txtResult.Text = String.Empty
        End Try

    End Sub
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click

        Dim etTool As New AlneRix.CYVOVOOutRun(True, TR_CreateBidirectionalNetworkWizard)

        ' The seven combo and text values go to the builder as plain strings, and an integer comes
        ' back.
        Dim msg As Integer = etTool.BuildBidirectionalNetwork(cmbLay.Text, txtResult.Text, cmbDirectionField.Text, cmbFromLevelField.Text, _
                                                              cmbToLevelField.Text, cmbFromToCostsField.Text, cmbToFromCostsField.Text)
        ' Only a return of 0 counts as success; any other value also clears
        ' ResultStore.ResultPath.
        If msg = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = TR_ProcessCompletedSuccessfully
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = TR_ProcessNotCompletedSuccessfully
        End If

        ' The shared result dialog is opened at the wizard's position with the wizard's owner, and
        ' it is modal, so the wizard closes only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click

        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged

        ' Typing or selecting a layer name rebuilds all five field lists for that name before the
        ' inputs are checked again.
        ComboBoxHelper.FillDirectionsField(cmbDirectionField, cmbLay.Text, "Geo_Level")
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromLevelField, cmbLay.Text)
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToLevelField, cmbLay.Text)
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbFromToCostsField, cmbLay.Text)
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbToFromCostsField, cmbLay.Text)
        working_CheckValues()
    End Sub
    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged

        working_CheckValues()

    End Sub


    ''' <summary>
    ''' The checks run in order and the first failure sets the message and disables Finish. For
    ''' example, a blank layer name shows the layer message even when a result path is filled in.
    ''' Finish is enabled only when the layer text is not blank, passes PathValidator.IsValidPath
    ''' with ".mdb", and the result box is not blank.
    ''' </summary>
    Private Sub working_CheckValues()

        Dim tempLayerName As String = cmbLay.Text
        If Trim(tempLayerName).Length = 0 Then
            labMessage.Text = TR_EnterALayerNameForTheLine
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not PathValidator.IsValidPath(tempLayerName, ".mdb") OrElse Trim(txtResult.Text).Length = 0 Then
            labMessage.Text = TR_EnterResultFolderAndFileName
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Loads the layers of the types in InputGeoTypes into cmbLay when the form opens.
    ''' </summary>
    Private Sub working_FillCmbLay()

        Dim geoItemList As New Collection

        Try

            geoItemList = LayerService.LoadLayers(InputGeoTypes)

            If geoItemList Is Nothing Then Exit Sub

            ' An empty or missing list leaves the combo unchanged. Any exception stops filling
            ' and shows its message, keeping the items already added.
            Select Case geoItemList.Count
                Case 0
                    Exit Sub
                Case Else
                    ' Items in a VB Collection are numbered from 1, so the loop runs from 1 to
                    ' Count inclusive.
                    Dim t As Integer = 1
                    Do Until t > geoItemList.Count


                        cmbLay.Items.Add(geoItemList.Item(t))
                        t += 1
                    Loop

            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Geometry types accepted as input, set to Polyline in the constructor.
    ''' </summary>
    Private InputGeoTypes As List(Of GeoType)

    ' The wizard's texts (plain: each name says its text).
    Private Const TR_ChooseInputLayerFirst As String = "Choose the input layer first"
    Private Const TR_Error As String = "Error"
    Private Const TR_CreateBidirectionalNetworkWizard As String = "Create Bidirectional Network"
    Private Const TR_ProcessCompletedSuccessfully As String = "Process completed successfully"
    Private Const TR_ProcessNotCompletedSuccessfully As String = "Process not completed successfully"
    Private Const TR_EnterALayerNameForTheLine As String = "Enter a layer name for the line"
    Private Const TR_EnterResultFolderAndFileName As String = "Enter result folder and file name"

#End Region

End Class
