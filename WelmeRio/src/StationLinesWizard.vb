''' <summary>
''' A form that gathers a polyline input layer, an output layer path, a station spacing, a side and
''' a line-length method, then passes them to CreateStationLines and reports the outcome in the
''' shared ResultDialog. The input layer comes from the list preloaded by initializeForm or from the
''' input file dialog, and the output path comes from the save dialog. Every edit to these inputs
''' re-runs checkData, which is the only code that enables cmdFinish, so Finish can only be pressed
''' after all of its checks pass. The last folders used by the dialogs are kept in
''' App.AppGlobals.Settings for the next use.
''' </summary>
Public Class StationLinesWizard
  ''' <summary>
  ''' Built when the field is initialised, before the constructor body runs, so
  ''' App.AppContext.Workspace must already be set when the form is created.
  ''' </summary>
  Private EtHelpHtml As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help\SPECIAL__.mht"

  Private g_myGeoTypes As List(Of GeoCore.GeoType)

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Dim fullHTMLPath As String = "file:///" & EtHelpHtml

    helpBrowser.Navigate(fullHTMLPath)

    ' Only Polyline is listed, so initializeForm loads only polyline layers into the combo.
    g_myGeoTypes = New List(Of GeoCore.GeoType)
    g_myGeoTypes.Add(GeoCore.GeoType.Polyline)
    labMessage.Text = ""
    ' Must run after g_myGeoTypes is filled, because initializeForm passes that list to
    ' LoadLayers.
    initializeForm()

  End Sub

  Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
    Try
      Dim etFD As New GeoCore.Tools.ValbeLix
      Dim previousFolderPath As String
      '
      previousFolderPath = App.AppGlobals.Settings.inputDialogPath
      etFD.SetPath(previousFolderPath)
      ' The dialog lists only items whose geometry type is Polyline.
      etFD.Filter = AddressOf isGeoTypeToFilter
      '
      etFD.ShowDialog()
      Dim fileItem As GeoCore.GeoFileItem = etFD.GeoFileItem
      '
      If fileItem Is Nothing Then Exit Sub
      '
      Dim fileLayerName As String = fileItem.FullFeatureName
      '
      If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
        ' For a FileGDB the geodatabase path itself is remembered as the next start location; for
        ' other files it is the containing folder, e.g. C:\data\roads.shp gives C:\data.
        App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
      Else
        App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
      End If
      '----------------------------
      cmbLay.Items.Add(fileLayerName)
      ' The chosen layer is appended without checking for duplicates, so picking the same layer
      ' twice lists it twice.
      Dim myIndex As Integer = cmbLay.Items.Count - 1
      ' Selecting the new item changes cmbLay.Text, which already triggers checkData through
      ' TextChanged.
      cmbLay.SelectedIndex() = myIndex
      checkData()
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  Private Function isGeoTypeToFilter(ByVal element As GeoCore.Tools.FileItem) As Boolean

    Return (element.GeoItem.GeoType = GeoCore.GeoType.Polyline)

  End Function
  ''' <summary>
  ''' Accepts FileGDB and Shapefile items; Or evaluates both comparisons.
  ''' </summary>
  Private Function isShapeFileToFilter(ByVal element As GeoCore.Tools.FileItem) As Boolean

    Return (element.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or element.GeoItem.FileType = GeoCore.GeoFileType.Shapefile

  End Function
  '

  Private Sub helpResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
    Try
      Dim layerInputName As String = cmbLay.Text
      ' An output layer can only be chosen once an input layer is named.
      If layerInputName = String.Empty Then
        MsgBox("check data !", MsgBoxStyle.OkOnly, "ETWizard")
        Exit Sub
      End If
      '     
      Dim etFD As New GeoCore.Tools.ValbeLix
      Dim previousFolderPath As String
      '
      previousFolderPath = App.AppGlobals.Settings.outputDialogPath
      etFD.SetPath(previousFolderPath)
      etFD.Filter = AddressOf isShapeFileToFilter
      '
      Dim fileItem As GeoCore.GeoFileItem = etFD.Save
      Dim inputFullName As String
      If Not (fileItem Is Nothing) Then
        '
        Select Case fileItem.FileType
          Case GeoCore.GeoFileType.FileGDB
            ' A FileGDB output is addressed as the geodatabase path, then
            ' App.AppGlobals.LayerSign, then the layer name.
            inputFullName = fileItem.FullFileName & App.AppGlobals.LayerSign & fileItem.LayerName
            App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
          Case Else
            inputFullName = fileItem.FullFileName
            App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
        End Select
        '
        If App.PathValidator.IsValidPath(inputFullName, False) Then
          ' When the path is valid but the layer cannot be created there, the name is blanked so
          ' no result path is built from it.
          If Not App.LayerService.IsLayerFileValid(inputFullName) Then
            MsgBox("impossible create layer: " & inputFullName)
            inputFullName = String.Empty

          End If
        End If
      Else
        '
        inputFullName = String.Empty
      End If

      '
      Dim resPath As String = App.LayerService.BuildResultPath(inputFullName)
      '
      txtResult.Text = resPath
      ' Setting txtResult.Text also fires txtResult_TextChanged, so validation runs twice here.
      checkData()
    Catch ex As Exception
      MsgBox(ex.Message)
      ' Clearing the output path leaves checkData keeping Finish disabled.
      txtResult.Text = String.Empty
    End Try
  End Sub

  Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
    ' Start the Dialog.

    Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, "Out Special")

    Dim lineLayer As String = cmbLay.Text
    Dim stationPointsLayer As String = txtResult.Text

    Dim msg As String = ""
    ' On a failed layer check the message is shown in ResultDialog over this form, and the wizard
    ' then closes without creating anything.
    If Not App.InputValidator.CheckLayerSelection(lineLayer, msg, "") Then
      App.AppContext.MainForms.ResultDialog.labRes.Text = msg
      App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
      App.AppContext.MainForms.ResultDialog.Left = Me.Left
      App.AppContext.MainForms.ResultDialog.Top = Me.Top
      App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

      ' Show the Dialog.
      Dim result As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
      Me.Close()
      Me.Dispose()
      Exit Sub
    End If

    Dim stationDistance As Double = Convert.ToDouble(txtStationDist.Text)
    Dim stationSide As String
    ' opSide0 maps to "Right" and opSide1 to "Left"; with neither checked the side is "None".
    If opSide0.Checked = True Then
      stationSide = "Right"
    ElseIf opSide1.Checked = True Then
      stationSide = "Left"
    Else
      stationSide = "None"
    End If

    ' opLen1 selects "BBOX" and opLen2 "Unlimit", both with length 0; otherwise opLen0 is assumed
    ' and the tolerance gives a "Custom" length.
    Dim arrowBBOX As Boolean = opLen1.Checked
    Dim arrowUnlimit As Boolean = opLen2.Checked

    Dim lineLengthMethod As String = String.Empty
    Dim arrowLength As Double
    If arrowBBOX Then
      lineLengthMethod = "BBOX"
      arrowLength = 0
    ElseIf arrowUnlimit Then
      lineLengthMethod = "Unlimit"
      arrowLength = 0
    Else
      lineLengthMethod = "Custom"
      If Not IsNumeric(txtTolerance.Text) Then
        MsgBox("Check the tolerance", MsgBoxStyle.OkOnly, "ETWizard")
        Exit Sub
      Else
        ' The text is converted implicitly to Double, e.g. "12.5" becomes 12.5.
        arrowLength = txtTolerance.Text
      End If
    End If

    ' A return code of 0 counts as success; any other value counts as failure.
    Dim resultCode As Integer = outRun.CreateStationLines(lineLayer, stationPointsLayer, stationDistance, stationSide, lineLengthMethod, arrowLength)
    If resultCode = 0 Then
      'to update the layer-tree and trees of TorvaRiaWizard
      App.ResultStore.SaveResultPath(stationPointsLayer)
      App.AppContext.MainForms.ResultDialog.labRes.Text = "Creation layer completed"
    Else
      ' On failure the stored result path is cleared so no stale path remains from an earlier run.
      App.ResultStore.ResultPath = ""
      App.AppContext.MainForms.ResultDialog.labRes.Text = "Impossible to create the layer"
    End If
    ' The dialog opens at the wizard's top-left corner and shares the wizard's owner.
    App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
    App.AppContext.MainForms.ResultDialog.Left = Me.Left
    App.AppContext.MainForms.ResultDialog.Top = Me.Top
    App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
    App.AppContext.MainForms.ResultDialog.ShowDialog()
    Me.Close()
    Me.Dispose()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

  Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


  End Sub

  Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
    checkData()
  End Sub

  Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
    checkData()
  End Sub

  ''' <summary>
  ''' The checks run in a fixed order; the first failure shows its message, disables Finish and
  ''' returns, and only when all pass is the message cleared and Finish enabled.
  ''' </summary>
  Private Sub checkData()
    Dim layerName As String = cmbLay.Text
    '
    If (Trim(layerName)).Length = 0 Then
      labMessage.Text = "Select the input layer !!!"
      cmdFinish.Enabled = False
      Exit Sub
    Else
      If Not App.PathValidator.IsValidPath(layerName, False) Then
        labMessage.Text = "Layer inexistant"
        cmdFinish.Enabled = False
        Exit Sub
      Else
        ' Both unit labels show the linear units of the input layer's spatial reference.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layerName)
        lblUnits1.Text = App.LayerService.GetLayerSrefLinearUnits(layerName)
        '
        Dim resultLayerFileName As String = txtResult.Text

        If (Trim(resultLayerFileName)).Length = 0 Then
          labMessage.Text = "Select the output layer !!!"
          cmdFinish.Enabled = False
          Exit Sub
        End If
        '
        If IsNumeric(Trim(txtStationDist.Text)) Then
          Dim station As Double = Convert.ToDouble(Trim(txtStationDist.Text))
          If station <= 0 Then
            labMessage.Text = "the lenght of lines is not long enough!!!"
            cmdFinish.Enabled = False
            Exit Sub
          End If
        Else
          labMessage.Text = "the lenght of lines is not long enough!!!"
          cmdFinish.Enabled = False
          Exit Sub
        End If
        'check distance
        If opLen0.Checked Then
          If Not IsNumeric(txtTolerance.Text) Then
            labMessage.Text = "tolerance value is not numeric!!!"
            cmdFinish.Enabled = False
            Exit Sub
          End If
        ElseIf opLen1.Checked Then
          If Not App.LayerService.CheckAreaForDefaultDistance(layerName) Then
            labMessage.Text = "the default distance is too large!!!"
            cmdFinish.Enabled = False
            Exit Sub
          End If
        ElseIf opLen2.Checked Then
          If Not App.LayerService.CheckAreaForDefaultDistance(layerName) Then
            labMessage.Text = "the default tolerance exceeds the dimension of layers!!!"
            cmdFinish.Enabled = False
            Exit Sub
          End If
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
      End If
    End If
  End Sub
  ''' <summary>
  ''' Any exception while loading is swallowed, leaving the combo with whatever items were added
  ''' before it.
  ''' </summary>
  Private Sub initializeForm()
    'imposto i valori di default
    Dim col0 As New Collection
    '
    Try
      col0 = App.LayerService.LoadLayers(g_myGeoTypes)
      If col0 Is Nothing Then Exit Sub
      Dim num As Integer = col0.Count()
      If num <= 0 Then Exit Sub
      '
      For i As Integer = 1 To num
        cmbLay.Items.Add(col0.Item(i))
      Next
    Catch ex As Exception
      Exit Sub
    End Try
    '
  End Sub

  Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
    Dim tbox As TextBox = CType(sender, TextBox)
    Dim c As Char = e.KeyChar
    ' A True result from FilterKeyChar marks the key as handled, so the character is not typed.
    e.Handled = App.NativeMethods.FilterKeyChar(tbox, c, False)
  End Sub

  Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
    checkData()
  End Sub

  Private Sub txtStationDist_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtStationDist.KeyPress
    Dim tbox As TextBox = CType(sender, TextBox)
    Dim c As Char = e.KeyChar
    e.Handled = App.NativeMethods.FilterKeyChar(tbox, c, False)
  End Sub

  Private Sub txtStationDist_TextChanged(sender As Object, e As EventArgs) Handles txtStationDist.TextChanged
    checkData()
  End Sub

  ''' <summary>
  ''' Only the custom option shows the tolerance box and its units label; lblUnits1 is left visible
  ''' either way.
  ''' </summary>
  Private Sub OpLen_Click(sender As Object, e As EventArgs) Handles opLen1.Click, opLen2.Click, opLen0.Click
    If opLen0.Checked Then
      txtTolerance.Visible = True
      lblUnits.Visible = True
    Else
      txtTolerance.Visible = False
      lblUnits.Visible = False
    End If
    checkData()
  End Sub

End Class
