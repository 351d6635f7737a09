' A wizard form that takes an input polyline or polygon layer and an output location, runs a
' multipart explode from one to the other and reports the outcome in a shared result dialog. The
' constructor loads a help page and fills the layer combo with layers of the two types in
' geoTypes. The input and output pickers put their paths into cmbLay and txtResult and remember
' the chosen folder in the app settings. Every change to either field runs CheckForRun, which
' enables Finish only when both fields are filled and the input path passes validation. Finish
' passes both texts to ExplodeMultipart, records or clears the result path by its return code,
' shows the result dialog and closes the wizard.
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Imports AlneRix
Public Class ExplodeWizard
   Inherits Form


   Dim helpPath As String
   Dim geoTypes As List(Of GeoCore.GeoType)  'Список видов объектов.
   Sub New()

      ' helpPath must be set before fileName below, which places it between two string table
      ' entries to form the address the browser opens.
      helpPath = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
      InitializeComponent()

      Dim fileName As String = App.StringTable.Lookup(26263) & helpPath & App.StringTable.Lookup(54742)


      helpBrowser.Navigate(fileName)

      ' geoTypes must be filled before FillLayers runs, because FillLayers passes it to LoadLayers
      ' to choose which layers are listed.
      geoTypes = New List(Of GeoType)
      geoTypes.Add(GeoType.PolyLine)
      geoTypes.Add(GeoType.Polygon)

      labMessage.Text = ""

      FillLayers()

   End Sub
   Private Sub FillLayers()
      Dim lays As New Collection
      Try
         lays = App.LayerService.LoadLayers(geoTypes)
         ' When LoadLayers returns Nothing, the combo stays empty and the user must pick the input
         ' through the file dialog.
         If lays Is Nothing Then Return

         If lays.Count > 0 Then
            ' A VB Collection is 1-based, so the loop runs from 1 to Count.
            For i As Integer = 1 To lays.Count
               cmbLay.Items.Add(lays.Item(i))
            Next
         End If

      Catch ex As Exception
         MsgBox(ex.Message)
      End Try

   End Sub
   ' Входной слой
   Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

      Try

         Dim layPath As String
         Dim fileDialog As New ValbeLix


         Dim pth As String = App.AppGlobals.Settings.inputDialogPath
         fileDialog.SetPath(pth)


         ' The dialog lists only polyline and polygon items, the same types as geoTypes.
         fileDialog.Filter = AddressOf FilterGeoTypePolyObj
         fileDialog.ShowDialog()
         Dim gItem As GeoCore.GeoFileItem = fileDialog.GeoFileItem
         If gItem Is Nothing Then Return

         layPath = gItem.FullFeatureName

         ' For a file geodatabase the remembered path is the database itself, otherwise the folder
         ' of the file, so the next dialog opens at that place.
         If gItem.FileType = GeoFileType.FileGDB Then
            App.AppGlobals.Settings.inputDialogPath = gItem.FullFileName
         Else
            App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gItem.FullFileName)
         End If

         Dim items As ComboBox.ObjectCollection = cmbLay.Items

         ' The path is appended even if the combo already holds it, so choosing the same layer
         ' twice leaves two entries.
         items.Add(layPath)
         Dim index As Integer = items.Count - 1
         cmbLay.SelectedIndex = index

         CheckForRun()
      Catch ex As Exception
         MsgBox(ex.Message)
      End Try

   End Sub

   Private Function FilterGeoTypePolyObj(e As GeoCore.Tools.FileItem) As Boolean

      Return e.GeoItem.GeoType = GeoCore.GeoType.PolyLine Or e.GeoItem.GeoType = GeoCore.GeoType.Polygon

   End Function

   Private Function FilterFile(e As GeoCore.Tools.FileItem) As Boolean
      Return e.GeoItem.FileType = GeoFileType.FileGDB Or e.GeoItem.FileType = GeoFileType.Shapefile
   End Function


   Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

      Try


         ' No output can be chosen until the input field has text.
         If cmbLay.Text = String.Empty Then
            MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
            Return
         End If

         Dim retPath As String
         Dim flgOkFileExist As Boolean
         Dim flgOkDir As Boolean

         Dim fileDialog As New ValbeLix
         fileDialog.SetPath(App.AppGlobals.Settings.outputDialogPath)
         fileDialog.Filter = AddressOf FilterFile
         Dim gItemOut As GeoCore.GeoFileItem = fileDialog.Save()

         If gItemOut IsNot Nothing Then
            If gItemOut.FileType = GeoCore.GeoFileType.FileGDB Then
               retPath = gItemOut.FullFeatureName
               App.AppGlobals.Settings.outputDialogPath = gItemOut.FullFileName
            Else
               retPath = gItemOut.FullFileName
               App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gItemOut.FullFileName)
            End If

            flgOkDir = App.PathValidator.IsValidPath(retPath, App.StringTable.Lookup(1586))

            If flgOkDir = True Then

               flgOkFileExist = App.LayerService.IsLayerFileValid(retPath)

               'Проверяем наличие файла. 
               If flgOkFileExist = False Then
                  Dim msg As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & retPath)
                  retPath = String.Empty
               End If

            End If

         Else
            retPath = String.Empty
         End If

         Dim fileName As String = App.LayerService.BuildResultPath(retPath)

         txtResult.Text = fileName

         CheckForRun()

      Catch ex As Exception
         Dim msg As MsgBoxResult = MsgBox(ex.Message)
         ' Clearing txtResult raises its TextChanged event, which runs CheckForRun and disables
         ' Finish.
         txtResult.Text = String.Empty

      End Try

   End Sub

   Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click


      Dim CYVOVOOutLocal As New CYVOVOOutRun(True, App.StringTable.Lookup(23134))  'Имя вызывающей программы.


      Dim inPath As String = cmbLay.Text
      Dim outPath As String = txtResult.Text


      ' A return value of 0 is treated as success; any other value is treated as failure and the
      ' stored result path is cleared.
      Dim result As Integer = CYVOVOOutLocal.ExplodeMultipart(inPath, outPath)

      If result = 0 Then
         App.ResultStore.SaveResultPath(outPath)

         App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
      Else
         App.ResultStore.ResultPath = ""

         App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
      End If


      ' The start position must be Manual for Left and Top to take effect, so the dialog opens
      ' exactly over the wizard.
      App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
      App.AppContext.MainForms.ResultDialog.Left = Me.Left
      App.AppContext.MainForms.ResultDialog.Top = Me.Top

      ' The dialog gets the wizard's own owner. ShowDialog blocks, and the wizard closes only
      ' after the dialog is dismissed.
      App.AppContext.MainForms.ResultDialog.Owner = Owner
      App.AppContext.MainForms.ResultDialog.ShowDialog()

      Close()
      Me.Dispose()

   End Sub

   Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

      Close()

   End Sub

   Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

   End Sub

   Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged

      CheckForRun()

   End Sub
 
   Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
      CheckForRun()
   End Sub

   ''' <summary>
   ''' The checks run in order and the first one that fails sets its message and disables Finish.
   ''' The output path is only checked for being non-blank, not validated.
   ''' </summary>
   Private Sub CheckForRun()
      Dim layPath As String = cmbLay.Text
      Dim flgOkFileExist As Boolean

      'Проверка входного слоя
      If Trim(layPath).Length = 0 Then
         labMessage.Text = App.StringTable.Lookup(45692)
         cmdFinish.Enabled = False
         Exit Sub
      End If

      flgOkFileExist = App.PathValidator.IsValidPath(layPath, App.StringTable.Lookup(1586))
      If flgOkFileExist = False Then
         labMessage.Text = App.StringTable.Lookup(45737)
         cmdFinish.Enabled = False
         Exit Sub
      End If

      'Проверка выходного файла слоя
      Dim resFile As String = txtResult.Text
      If Trim(resFile).Length = 0 Then
         labMessage.Text = App.StringTable.Lookup(45796)
         cmdFinish.Enabled = False
         Exit Sub
      End If


      labMessage.Text = ""
      cmdFinish.Enabled = True
   End Sub


End Class
