' Runs a wizard form that imports a MapInfo TAB file into a chosen output layer. The input comes
' from the combo box, which is filled at construction from LayerService or by browsing for a .tab
' file. The output comes from a save dialog that lists only MapInfo and FileGDB items. Every
' change to either field re-runs checkFinish, which enables Finish only when both are set. Finish
' runs the import, shows the shared result dialog modally, then closes and disposes the wizard.
Imports App
Imports GeoCore.Tools
Imports System.IO

Public Class ImportMapInfoWizard

  Dim helpFilesDir As String
  Private layers,layersPolygon As List(Of GeoCore.GeoType)

  Public Sub New()
    ' The help folder is the workspace directory plus a sub-folder named by vrc.dpulsX, and the
    ' help page is under its spatialdb folder.
    helpFilesDir = AppContext.Workspace.Info.DirectoryPath & "\" & vrc.dpulsX
    InitializeComponent()

    Dim src As String = "file:///" & helpFilesDir & "\spatialdb\ImportMapInfoWizard.html"
    helpBrowser.Navigate(src)
    labMessage.Text = ""
    ' Runs after InitializeComponent because it adds items to cmbLay, which must already exist.
    loadListOfLayers()

  End Sub

  Private Sub loadListOfLayers()

    Dim collAllLayers As New Collection
    ' Any error is shown in a message box, and the list keeps whatever items were added before it.
    Try
      collAllLayers = LayerService.LoadLayers(layers)
      If Not collAllLayers Is Nothing Then
        If collAllLayers.Count > 0 Then
          Dim idx As Integer
          ' Collection indices start at 1, so the loop runs from 1 to Count.
          For idx = 1 To collAllLayers.Count
            Dim retIdx As Integer
            retIdx = cmbLay.Items.Add(collAllLayers(idx))
          Next
        End If
      End If
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Despite its name, this handles the input-layer button. On OK, the chosen path is appended to
  ''' the combo, selected and its folder remembered. On cancel, the combo text is cleared.
  ''' </summary>
  Private Sub cmdOutputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

    Try
      fileOpenDialog.Title = "Файл формата MapInfo TAB"
      fileOpenDialog.Filter = "TAB-File |*.tab"
      fileOpenDialog.FileName = ""
      fileOpenDialog.InitialDirectory = AppGlobals.Settings.inputFilePath
      Dim resD As DialogResult = fileOpenDialog.ShowDialog()
      If resD = Windows.Forms.DialogResult.OK Then
        Dim strLayerName As String = fileOpenDialog.FileName
        cmbLay.Items.Add(strLayerName)
        Dim itemCount As Integer = cmbLay.Items.Count
        Dim Ind As Integer = itemCount - 1
        ' Selecting the new last item changes the combo text, which already fires checkFinish
        ' through cmbLay_TextChanged before the explicit call below.
        cmbLay.SelectedIndex = Ind
        AppGlobals.Settings.inputFilePath = Path.GetDirectoryName(strLayerName)

      Else
        ' reset combo 
        Me.cmbLay.Text = String.Empty
      End If
      checkFinish()

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Returns True only for the Polygon, Polyline, Point and Text geo types.
  ''' </summary>
  Private Function checkGeoItemType(ByVal item As GeoCore.Tools.FileItem) As Boolean
    If item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or item.GeoItem.GeoType = GeoCore.GeoType.Point Or item.GeoItem.GeoType = GeoCore.GeoType.Text Then
      Return True
    Else
      Return False
    End If
  End Function


  Private Function checkGeoItem(ByVal item As GeoCore.Tools.FileItem) As Boolean
    ' Used as the save dialog's filter, so only MapInfo and FileGDB items are offered.
    If item.GeoItem.FileType = GeoCore.GeoFileType.MapInfo Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Then
      Return True
    Else
      Return False
    End If
  End Function

  Private Sub cmdOutputResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
    Try
      ' An output cannot be chosen until the input combo has text.
      If Me.cmbLay.Text = String.Empty Then
        Dim msResult As MsgBoxResult = MsgBox("Не задан слой выходного формата (обязательное поле)!", , "Ошибка!")
        Exit Sub
      End If
      Dim etDialog As New ValbeLix
      Dim lastPath As String = AppGlobals.Settings.outputDialogPath
      etDialog.SetPath(lastPath)
      Dim checkFileItem As Predicate(Of FileItem) = New Predicate(Of FileItem)(AddressOf checkGeoItem)
      etDialog.Filter = checkFileItem
      Dim res As GeoCore.GeoFileItem = etDialog.Save()
      Dim lcResult As String
      If Not res Is Nothing Then
        ' For TorvaRiaTab the feature name becomes the result and the full file name is remembered.
        ' Other types remember only the folder.
        If res.FileType = GeoCore.GeoFileType.MapInfo Then
          lcResult = res.FullFeatureName
          AppGlobals.Settings.outputDialogPath = res.FullFileName
        Else
          lcResult = res.FullFileName
          AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(res.FullFileName)
        End If

        ' The layer-file check runs only for results that pass IsValidPath. A failing check clears
        ' the result instead of keeping it.
        Dim isGeo As Boolean = PathValidator.IsValidPath(lcResult, StringTable.Lookup(1586))
        If isGeo = True Then
          Dim chchck As Boolean = LayerService.IsLayerFileValid(lcResult)
          If chchck = False Then
            Dim msResult As MsgBoxResult = MsgBox("Для выходного файла слои не заданы : " & lcResult)
            lcResult = String.Empty
          Else
          End If

        End If

      Else
        lcResult = String.Empty
      End If
      ' An empty result, from a cancelled dialog or a failed check, still goes through
      ' BuildResultPath, so txtResult shows whatever it returns for an empty string.
      Dim lcout = LayerService.BuildResultPath(lcResult)
      Me.txtResult.Text = lcout
      checkFinish()
    Catch ex As Exception
      Dim msResult As MsgBoxResult = MsgBox(ex.Message)
      ' Clearing the text fires txtResult_TextChanged, which disables Finish again.
      txtResult.Text = String.Empty
    End Try
  End Sub

  ''' <summary>
  ''' Passes the combo text and result text to ImportFromMapInfo. Any result other than OK also
  ''' clears ResultStore.ResultPath.
  ''' </summary>
  Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

    Dim etTorvaRiaWiz As New AlneRix.CYVOVOOutRun(True, "Импорт файл в формате MapInfo TAB")
    Dim inputLayer As String = Me.cmbLay.Text 'OK
    Dim outputLayer As String = Me.txtResult.Text
    Dim outStr As String = String.Empty
    Dim WizResult As Integer = etTorvaRiaWiz.ImportFromMapInfo(inputLayer, outputLayer)
    If WizResult = CYVOVO_RES.OK Then
      AppContext.MainForms.ResultDialog.labRes.Text = vrc.lrc
    Else
      ResultStore.ResultPath = String.Empty
      AppContext.MainForms.ResultDialog.labRes.Text = vrc.lrci
    End If
    ' Manual positioning is needed for Left and Top to apply, so the result dialog opens at the
    ' wizard's top-left corner under the same owner.
    AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
    AppContext.MainForms.ResultDialog.Left = Me.Left
    AppContext.MainForms.ResultDialog.Top = Me.Top
    AppContext.MainForms.ResultDialog.Owner = Owner
    Dim dlgres = AppContext.MainForms.ResultDialog.ShowDialog
    ' The result dialog is modal, so the wizard closes only after the user dismisses it.
    Me.Close()
    Me.Dispose()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

  Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

  End Sub


  Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
    checkFinish()
  End Sub

  Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
    checkFinish()
  End Sub

  ''' <summary>
  ''' Checks run in order and the first failure sets its message and disables Finish. For example, a
  ''' blank input shows the first message even if the output is also blank. The output is only
  ''' checked for being non-blank.
  ''' </summary>
  Private Sub checkFinish()
    Dim lcLay = Me.cmbLay.Text
    If Trim(lcLay).Length = 0 Then
      labMessage.Text = "Не задан входной слой(обязательное поле)!"
      Me.cmdFinish.Enabled = False
      Return
    End If

    ' A combo entry that is not an existing file path, such as a name loaded by loadListOfLayers,
    ' fails here.
    If File.Exists(lcLay) = False Then
      labMessage.Text = "Не задан существующий входной слой(обязательное поле)!"
      Me.cmdFinish.Enabled = False
      Return
    End If

    Dim lcRes = Me.txtResult.Text
    If Trim(lcRes).Length = 0 Then
      labMessage.Text = "Не задан выходной слой(обязательное поле)!"
      Me.cmdFinish.Enabled = False
      Return
    End If

    labMessage.Text = ""
    Me.cmdFinish.Enabled = True
  End Sub


End Class
