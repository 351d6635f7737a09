' A wizard form collects a point input layer, a polyline reference layer, an output location and a
' positive tolerance, then passes them to PointsAngleAndPosition. The constructor sets the allowed
' geometry types and fills both combos from LayerService. The browse buttons open the GeoCore
' dialog with a geometry filter, add the chosen name and select it, and store the folder in the
' shared settings. Each change to the input, reference, result or tolerance text reruns
' CheckInputs, which enables Finish only when every check passes. Finish runs the operation, shows
' the shared result dialog at the wizard's position, then closes and disposes the form.
Imports AlneRix

Public Class PointAngleAndPositionWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this base path is already set when
    ''' New builds the help file path from it.
    ''' </summary>
    Dim gHelpBasePath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)

    ' i tipi geometrici selezionabili nella selezione layer
    Private inputLayerTypes As List(Of GeoCore.GeoType)
    Private refLayerTypes As List(Of GeoCore.GeoType)


    ''' <summary>
    ''' The two type lists must be filled before LoadInputLayers and LoadReferenceLayers run,
    ''' because those methods pass the lists to LoadLayers.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim gHelpPathFile As String = App.StringTable.Lookup(26263) & gHelpBasePath & App.StringTable.Lookup(98769)
        ' The help address is one table string, then the base path, then a second table string,
        ' joined in that order.
        helpBrowser.Navigate(gHelpPathFile)
        ' -------- aggiunta del tipo di geolayer selezionabile
        '------------posizione (1 punto)
        inputLayerTypes = New List(Of GeoCore.GeoType)
        inputLayerTypes.Add(GeoCore.GeoType.Point)
        '-------- creazione dell'array
        refLayerTypes = New List(Of GeoCore.GeoType)
        refLayerTypes.Add(GeoCore.GeoType.Polyline)

        labMessage.Text = ""

        LoadInputLayers()
        LoadReferenceLayers()

    End Sub

    ''' <summary>
    ''' Adds every point layer that LayerService reports to InputLayerCombo, in the order the
    ''' service returns them.
    ''' </summary>
    Private Sub LoadInputLayers()
        Dim layers As Collection = New Collection
        ' If loading fails, the error is shown in a message box, the combo keeps whatever was added
        ' so far, and the browse button still lets the user pick a layer.
        Try
            layers = App.LayerService.LoadLayers(inputLayerTypes)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    ' A VB Collection is indexed from 1, so the loop runs from 1 to Count rather
                    ' than from 0.
                    For i As Integer = 1 To layers.Count
                        InputLayerCombo.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Works like LoadInputLayers, but loads polyline layers into cmbRefLay; a failure is shown in
    ''' a message box and the combo keeps the entries added so far.
    ''' </summary>
    Private Sub LoadReferenceLayers()
        Dim layers As Collection = New Collection
        Try
            layers = App.LayerService.LoadLayers(refLayerTypes)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    For i As Integer = 1 To layers.Count
                        cmbRefLay.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a point layer from disk, adds it to the input combo and selects it there.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            Dim geoItem As GeoCore.GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogPath)
            dlg.Filter = AddressOf PointLayerFilter
            dlg.ShowDialog()
            geoItem = dlg.GeoFileItem
            ' If the dialog gives back no item, the combo and the stored dialog path are left as
            ' they were.
            If geoItem Is Nothing Then
                Return
            End If
            layerName = geoItem.FullFeatureName
            ' For a file geodatabase the stored path is the item's full file name itself; for
            ' other types it is the containing folder, so the next browse opens in the same place.
            ' The reference browse button reads and writes this same setting.
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If
            ' The name is appended even when the combo already holds it, so picking the same layer
            ' twice gives two entries; selecting the last index shows the new one.
            InputLayerCombo.Items.Add(layerName)
            Dim lastIndex As Integer = InputLayerCombo.Items.Count - 1
            InputLayerCombo.SelectedIndex = lastIndex
            CheckInputs()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Function PointLayerFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    ''' <summary>
    ''' Restricts the save dialog to file geodatabase and shapefile targets.
    ''' </summary>
    Private Function OutputFileFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Asks for an output location, but only after an input layer has been chosen; the result box
    ''' receives the path that BuildResultPath derives.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            If InputLayerCombo.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If
            Dim resultName As String
            Dim isValidFile, isValidPath As Boolean
            Dim geoItem As GeoCore.GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dialogPath)
            dlg.Filter = AddressOf OutputFileFilter
            geoItem = dlg.Save()
            Dim resultPath As String
            If geoItem IsNot Nothing Then
                ' Inside a geodatabase the result is named by its feature name; a shapefile is
                ' named by its full file name.
                If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    resultName = geoItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    resultName = geoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If
                ' When IsValidPath returns False, resultName keeps the picked name and goes on to
                ' BuildResultPath unchanged; only a failed file check clears it.
                isValidPath = App.PathValidator.IsValidPath(resultName, App.StringTable.Lookup(1586))
                If isValidPath Then
                    isValidFile = App.LayerService.IsLayerFileValid(resultName)
                    If Not isValidFile Then
                        MsgBox(App.StringTable.Lookup(45431) & resultName, MsgBoxStyle.OkOnly)
                        ' Clearing the name means BuildResultPath receives an empty string, just
                        ' as when the dialog returns no item.
                        resultName = String.Empty
                    End If
                End If
            Else
                resultName = String.Empty
            End If
            resultPath = App.LayerService.BuildResultPath(resultName)
            ' Setting the text also raises txtResult_TextChanged, which runs CheckInputs as well.
            txtResult.Text = resultPath
            CheckInputs()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            ' Clearing the box raises TextChanged, so CheckInputs runs again with an empty result.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Checks the layer selection once more before running; on a failed check the result dialog
    ''' shows the message from CheckLayerSelection and the wizard closes without running.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim outRun As New CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inputLayer As String = InputLayerCombo.Text
        Dim refLayer As String = cmbRefLay.Text
        Dim resultLayer As String = txtResult.Text
        Dim message As String = ""
        If Not App.InputValidator.CheckLayerSelection(inputLayer, message, refLayer) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            ' Manual start position is needed for the Left and Top values below to place the
            ' dialog over the wizard.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
        Else
            ' Finish is enabled only after CheckInputs has found this text numeric and greater
            ' than zero.
            Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)
            Dim keepSourceSref As Boolean = chkKeepSourceSref.Checked
            Dim res As Integer = outRun.PointsAngleAndPosition(inputLayer, refLayer, resultLayer, tolerance, keepSourceSref)
            ' A return value of 0 is treated as success and the result path is saved; any other
            ' value clears ResultPath.
            If res = 0 Then
                App.ResultStore.SaveResultPath(resultLayer)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Closes the form without running anything; unlike Finish, it does not call Dispose.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Left empty; changes to the input are handled in InputLayerCombo_TextChanged.
    ''' </summary>
    Private Sub InputLayerCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InputLayerCombo.SelectedIndexChanged
    End Sub

    Private Sub InputLayerCombo_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InputLayerCombo.TextChanged
        CheckInputs()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        CheckInputs()
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order: input present, input path valid, result present,
    ''' reference present, reference path valid, then tolerance. The first failure sets its message
    ''' and disables Finish, and later checks are skipped. For example, with valid layers and a
    ''' result set, a tolerance of "0.5" clears the message and enables Finish, while "0", "-1" or
    ''' "abc" disables it.
    ''' </summary>
    Private Sub CheckInputs()
        Dim inputLayer As String = InputLayerCombo.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
        Else
            Dim resultLayer, refLayer As String
            Dim tolerance As Double
            If Not App.PathValidator.IsValidPath(inputLayer, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(45737)
                cmdFinish.Enabled = False
            Else
                resultLayer = txtResult.Text
                If Trim(resultLayer).Length = 0 Then
                    labMessage.Text = App.StringTable.Lookup(45796)
                    cmdFinish.Enabled = False
                Else
                    refLayer = cmbRefLay.Text
                    If Trim(cmbRefLay.Text).Length = 0 Then
                        labMessage.Text = App.StringTable.Lookup(51033)
                        cmdFinish.Enabled = False
                    Else
                        If Not App.PathValidator.IsValidPath(refLayer, App.StringTable.Lookup(1586)) Then
                            labMessage.Text = App.StringTable.Lookup(51092)
                            cmdFinish.Enabled = False
                        Else
                            ' The units label follows the spatial reference that will be kept: the
                            ' input layer's when the box is checked, otherwise the reference
                            ' layer's. It is set before the tolerance check, so the units show
                            ' even while the tolerance is invalid.
                            If chkKeepSourceSref.Checked Then
                                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputLayer)
                            Else
                                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(refLayer)
                            End If
                            If IsNumeric(Trim(txtTolerance.Text)) Then
                                tolerance = Convert.ToDouble(Trim(txtTolerance.Text))
                                ' Zero and negative values are rejected with the same message as
                                ' text that is not numeric.
                                If tolerance <= 0 Then
                                    labMessage.Text = App.StringTable.Lookup(47655)
                                    cmdFinish.Enabled = False
                                    Return
                                End If
                            Else
                                labMessage.Text = App.StringTable.Lookup(47655)
                                cmdFinish.Enabled = False
                                Return
                            End If
                            labMessage.Text = ""
                            cmdFinish.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like cmdInputLayer_Click but for polyline reference layers and cmbRefLay, and shares
    ''' the same stored dialog path.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim layerName As String
            Dim geoItem As GeoCore.GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogPath)
            dlg.Filter = AddressOf ReferenceLayerFilter
            dlg.ShowDialog()
            geoItem = dlg.GeoFileItem
            If geoItem Is Nothing Then Return
            layerName = geoItem.FullFeatureName
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If
            cmbRefLay.Items.Add(layerName)
            Dim lastIndex As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = lastIndex
            CheckInputs()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Function ReferenceLayerFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.TextChanged
        CheckInputs()
    End Sub

    ''' <summary>
    ''' The value FilterKeyChar returns becomes e.Handled; True stops the typed character from
    ''' reaching the tolerance box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim textBox As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(textBox, keyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        CheckInputs()
    End Sub

    ''' <summary>
    ''' Updates the units label when the checkbox changes. It uses the same layer checks as
    ''' CheckInputs but does not change the Finish button or the message. Any exception is caught,
    ''' and the label then keeps its last value.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(InputLayerCombo.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then Return
            Dim inputLayer As String = InputLayerCombo.Text
            Dim refLayer As String = cmbRefLay.Text
            If Not App.PathValidator.IsValidPath(inputLayer, App.StringTable.Lookup(1586)) Then Return
            If Not App.PathValidator.IsValidPath(refLayer, App.StringTable.Lookup(1586)) Then
                Return
            End If
            If chkKeepSourceSref.Checked Then
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputLayer)
            Else
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(refLayer)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
