' A Windows Forms wizard that collects a polygon input layer and an output path, then passes both
' names to `CYVOVOOutRun.PolygonsToEqualAreaCircles`. The input comes from the combo, which is
' pre-filled with loaded polygon layers, or from an open dialog filtered to polygon items. The
' output comes from a save dialog filtered to DXF and Shapefile items and is checked before it is
' shown in `txtResult`. `CheckControls` reruns whenever either text changes and gates the Finish
' button. Both dialogs store their last location in `AppGlobals.Settings`.
Imports App
Imports AlneRix

Public Class PolygonsToEACirclesWizard
    Private helpFileName As String
    ''' <summary>
    ''' These are the geometry types handed to `LayerService.LoadLayers`; the constructor sets this
    ''' list to Polygon only.
    ''' </summary>
    Private fLayerTypes As List(Of GeoCore.GeoType)

    Public Sub New()
        ' `helpBrowser` is created by `InitializeComponent`, so the path can be built here but
        ' navigation must wait until after that call.
        helpFileName = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
        ' Этот вызов является обязательным конструктором.
        InitializeComponent()
        ' Добавление инициализации после вызова InitializeComponent().
        Dim fileUri As String = StringTable.Lookup(26263) & helpFileName & StringTable.Lookup(78234)
        helpBrowser.Navigate(fileUri)
        'set Layers
        fLayerTypes = New List(Of GeoCore.GeoType)
        fLayerTypes.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""
        FillLayersCombo()
    End Sub
#Region " DoLayers "
    ''' <summary>
    ''' Copies the loaded layers into the combo. If the loader returns Nothing or any exception
    ''' occurs, it returns silently and keeps whatever items were already added.
    ''' </summary>
    Private Sub FillLayersCombo()
        Dim layItems As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Try
            layItems = LayerService.LoadLayers(fLayerTypes)
            If (layItems Is Nothing) Then
                Return
            End If
            If layItems.Count > 0 Then
                Dim Count As Integer
                ' A VB `Collection` is 1-based, so three layers are read as items 1, 2 and 3.
                For Count = 1 To layItems.Count
                    cmbLay.Items.Add(layItems.Item(Count))
                Next
            End If
        Catch exc As Exception
            Return
        End Try

    End Sub
#End Region 'DoLayers

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim p As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(p)
            fileDialog.Filter = AddressOf fcFilterPoly
            fileDialog.ShowDialog()
            Dim geoFileItem As GeoCore.GeoFileItem = fileDialog.GeoFileItem
            If geoFileItem Is Nothing Then
                Return
            End If
            Dim inputLayerName As String = geoFileItem.FullFeatureName
            ' A DXF item stores its full file name as the next dialog path. Other types store only
            ' the folder, so `C:\data\roads.shp` stores `C:\data`.
            If geoFileItem.FileType = GeoCore.GeoFileType.DXF Then
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If
            ' Selecting the new last item changes the combo text, which also triggers
            ' `CheckControls` through `TextChanged`.
            cmbLay.Items.Add(inputLayerName)
            Dim ii As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ii
            CheckControls()
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    Private Function fcFilterPoly(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoCore.GeoType.Polygon)
    End Function

    ''' <summary>
    ''' Used by the save dialog. It accepts only DXF or Shapefile targets.
    ''' </summary>
    Private Function fcFilterRasterAndOle(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoCore.GeoFileType.DXF Or _
                item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' Is There an input Layer?
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If
            Dim outputFileName As String
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim p As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(p)
            fileDialog.Filter = AddressOf fcFilterRasterAndOle
            Dim geoFileItem As GeoCore.GeoFileItem = fileDialog.Save()
            If Not geoFileItem Is Nothing Then
                If geoFileItem.FileType = GeoCore.GeoFileType.DXF Then
                    ' For DXF, the output name is the file name, then a looked-up separator, then
                    ' the layer name, so it addresses a layer inside the file.
                    outputFileName = geoFileItem.FullFileName & StringTable.Lookup(5310) & geoFileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    outputFileName = geoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If
                'Does output layer exist?
                If PathValidator.IsValidPath(outputFileName, StringTable.Lookup(1586)) Then

                    Dim exist As Boolean
                    'Проверка на наличие файла с данным именем.
                    exist = LayerService.IsLayerFileValid(outputFileName)
                    'Если файл существует то задаем новое имя или отменяем команду.
                    If exist = False Then
                        ' When `IsLayerFileValid` returns False, the user sees the name and it is
                        ' emptied. `BuildResultPath` then receives an empty string, just as when
                        ' the dialog is cancelled.
                        MsgBox(StringTable.Lookup(45431) & outputFileName)
                        outputFileName = String.Empty
                    End If
                End If
            Else
                outputFileName = String.Empty
            End If
            ' Return full Layer name
            Dim fileName As String = LayerService.BuildResultPath(outputFileName)
            ' Setting the text fires `txtResult_TextChanged`, so the Finish button state is
            ' refreshed twice here.
            txtResult.Text = fileName
            CheckControls()
        Catch exc As Exception
            MsgBox(exc.Message)
            ' Clearing the result makes `CheckControls` disable Finish through the `TextChanged`
            ' handler.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim cyvovo_OUT As CYVOVOOutRun = New CYVOVOOutRun(True, StringTable.Lookup(23134))       'CYVOVO OutSystem intance
        Dim inputLayerName As String = cmbLay.Text
        Dim ouputLayerName As String = txtResult.Text
        Dim errText As String = ""
        ' If the selection fails this check, the error text is shown in the shared result dialog
        ' and the wizard closes without running the conversion.
        Dim val As Boolean = InputValidator.CheckLayerSelection(inputLayerName, errText, "")
        If (val = False) Then
            AppContext.MainForms.ResultDialog.labRes.Text = errText
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim res As DialogResult = AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else
            ' A return of 0 is treated as success and the output path is saved. Any other value
            ' clears `ResultStore.ResultPath` and shows a failure message.
            Dim res As Integer = cyvovo_OUT.PolygonsToEqualAreaCircles(inputLayerName, ouputLayerName)
            If (res = 0) Then
                ResultStore.SaveResultPath(ouputLayerName)
                AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
            Else
                ResultStore.ResultPath = ""
                AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
            End If
            ' The shared result dialog opens at the wizard's top-left corner, shares the wizard's
            ' owner, and is modal.
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            ' The form is disposed right after closing, so it cannot be shown again and a new
            ' instance is needed each time.
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selection changes also change the text, so `cmbLay_TextChanged` already covers them.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckControls()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckControls()
    End Sub
    ''' <summary>
    ''' Runs three checks in order: input empty, input path invalid, output empty. The first failure
    ''' sets its message, disables Finish and stops. Whitespace-only text such as two spaces counts
    ''' as empty after `Trim`. The output path is not path-checked here, only tested for emptiness.
    ''' </summary>
    Private Sub CheckControls()
        Dim inputLayerName As String = cmbLay.Text
        If Trim(inputLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If
        Dim ouputLayerName As String = txtResult.Text
        If PathValidator.IsValidPath(inputLayerName, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If
        If Trim(ouputLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
End Class
