' A Windows Forms wizard that exports one chosen point or polyline layer to a .geojson file. The
' constructor opens a help page and fills the layer combo from LayerService. The user can also
' browse for a dataset, which is appended to the combo and selected. Any change to the layer text
' or the output path reruns ValidateForm, which enables Finish only when every check passes.
' Finish runs the exporter and shows the shared result dialog over the wizard, then closes and
' disposes the form. Both browse handlers store the folder they used in AppGlobals.Settings, so
' the next dialog opens there.
Imports GeoCore.Tools
Imports GeoCore
Imports App
Public Class ExportGeoJsonWizard
    ''' <summary>
    ''' Built when the form is created, so the workspace directory must already be set.
    ''' </summary>
    ' The wizard's own texts (each gives its own name); S_GeoJsonFilter is its save dialog's filter.
    Private Const S_HelpPath As String = "S_HelpPath"
    Private Const S_ExportToGeoJson As String = "S_ExportToGeoJson"
    Private Const S_SuccessCreatingGeoJsonFile As String = "S_SuccessCreatingGeoJsonFile"
    Private Const S_HolsLay As String = "S_HolsLay"
    Private Const S_GeoJsonFilter As String = "GeoJSON (*.geojson)|*.geojson"
    Private Const S_SelectOutputFile As String = "S_SelectOutputFile"
    ''' <summary>
    ''' Strings are joined with no separator added, so the path is only well formed if DirectoryPath
    ''' ends in one.
    ''' </summary>
    Dim mainDir As String = AppContext.Workspace.Info.DirectoryPath & S_HelpPath
    ''' <summary>
    ''' Geo types passed to LayerService.LoadLayers; they decide which layers the combo offers at
    ''' start.
    ''' </summary>
    Dim shapeTypes As List(Of GeoType)

    Sub New()
        InitializeComponent()

        Dim helpPath As String = "file://" & mainDir & S_ExportToGeoJson
        helpBrowser.Navigate(helpPath)

        ' Only Polyline and Point are listed. This matches what IsValidTypeDataset lets the browse
        ' dialog show.
        shapeTypes = New List(Of GeoType)
        shapeTypes.Add(GeoType.Polyline)
        shapeTypes.Add(GeoType.Point)
        shapeTypes.Add(GeoType.Polyline)
        shapeTypes.Add(GeoType.Point)

        labMessage.Text = ""

        FillFormLayers()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fDlg As New ValbeLix()
            Dim curPath = AppGlobals.Settings.inputDialogPath
            fDlg.SetPath(curPath)
            ' The dialog uses this predicate to limit which datasets it offers.
            fDlg.Filter = AddressOf IsValidTypeDataset
            fDlg.ShowDialog()
            Dim vectFileItem = fDlg.GeoFileItem
            ' A Nothing item ends the handler and leaves the combo and settings unchanged.
            If vectFileItem Is Nothing Then Exit Sub
            Dim layKey As String
            layKey = vectFileItem.FullFeatureName

            ' For shapefiles the next browse starts at the file itself, and for other types at its
            ' containing directory.
            If vectFileItem.FileType = GeoFileType.Shapefile Then AppGlobals.Settings.inputDialogPath = vectFileItem.FullFileName Else AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(vectFileItem.FullFileName)
            Dim curLayName = layKey
            ' The name is appended even if the combo already holds it. Selecting it changes Text,
            ' which also raises TextChanged.
            cmbLay.Items.Add(curLayName)
            Dim index = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index
            ValidateForm()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsValidTypeDataset(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline Or item.GeoItem.GeoType = GeoType.Point Or item.GeoItem.GeoType = GeoType.Polyline Or item.GeoItem.GeoType = GeoType.Point
    End Function

    Private Function IsVolDynamicType(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Shapefile Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim Exporter As New AlneRix.CYVOVOOutRun(True, "Exporting to JSON")
        Dim sourceLayer As String = cmbLay.Text
        Dim outPath As String = txtResult.Text
        ' A return of 0 is success. Any other value shows the error text and clears
        ' ResultStore.ResultPath, so no path from an earlier run remains.
        Dim res As Integer = Exporter.ExportToGeoJson(sourceLayer, outPath)
        If res = 0 Then
            AppContext.MainForms.ResultDialog.labRes.Text = S_SuccessCreatingGeoJsonFile
        Else
            ResultStore.ResultPath = String.Empty
            AppContext.MainForms.ResultDialog.labRes.Text = "Error creating GeoJSON file"
        End If
        ' The shared dialog is placed at the wizard's top-left and given the same owner.
        ' ShowDialog is modal, so Close and Dispose run only after it is dismissed.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ValidateForm()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        ValidateForm()
    End Sub

    ''' <summary>
    ''' The checks run in order: layer text present, layer path valid, output path present. The
    ''' first failure shows its message and disables Finish. Only when all pass is the message
    ''' cleared and Finish enabled.
    ''' </summary>
    Private Sub ValidateForm()
        Dim feName As String = cmbLay.Text
        If Trim(feName).Length = 0 Then
            labMessage.Text = "Input layer is not selected"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The layer name is checked by PathValidator together with the S_HolsLay text.
        If Not PathValidator.IsValidPath(feName, S_HolsLay) Then
            labMessage.Text = "Invalid Holes layer structure or Holes layer does not exist"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim res As String = txtResult.Text
        If Trim(res).Length = 0 Then
            labMessage.Text = "Outputput file is not specified"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub FillFormLayers()
        ' Collection is 1-based, which is why the loop runs from 1 to Count.
        Dim layers As New Collection
        ' If loading throws, the error is shown in a message box and the list keeps whatever was
        ' added before the failure.
        Try
            layers = LayerService.LoadLayers(shapeTypes)
            If Not layers Is Nothing Then
                If layers.Count > 0 Then
                    Dim index As Integer
                    For i As Integer = 1 To layers.Count
                        index = cmbLay.Items.Add(layers.Item(i))
                    Next

                End If
            End If
        Catch excp As Exception
            MsgBox(excp.Message)
        End Try
    End Sub

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            FileSaveDialog.Filter = S_GeoJsonFilter
            FileSaveDialog.Title = S_SelectOutputFile
            FileSaveDialog.FileName = ""
            FileSaveDialog.InitialDirectory = AppGlobals.Settings.inputFilePath
            ' Cancelling or returning an empty name clears txtResult. Through ValidateForm this
            ' disables Finish.
            If FileSaveDialog.ShowDialog() = DialogResult.OK Then
                If FileSaveDialog.FileName <> String.Empty Then
                    Dim OutFName As String = FileSaveDialog.FileName
                    txtResult.Text = OutFName
                    ' Stores the chosen output folder for the next save dialog.
                    AppGlobals.Settings.inputFilePath = System.IO.Path.GetDirectoryName(OutFName)
                Else
                    txtResult.Text = String.Empty
                End If
            Else
                txtResult.Text = String.Empty
            End If
            ValidateForm()
        Catch excp As Exception
            MsgBox(excp.Message)
            ' Clearing the text raises TextChanged, which reruns ValidateForm and leaves Finish
            ' disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub
End Class
