' Collects the inputs for placing random points along polyline features, runs that operation and
' reports the outcome. The constructor points the help browser at a local page and fills the input
' list with polyline layers from LayerService. An input layer can also be added through a file
' browser, and the output is picked through a save dialog and then passed through
' LayerService.BuildResultPath. Changes to the input, output and point settings rerun
' UpdateStatus, which enables Finish only when every check passes. Finish validates the layer,
' runs RandomPointsOnPolylines, shows the shared ResultDialog with the result, then closes and
' disposes the form.
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Imports AlneRix
Imports App
Public Class RandomPointsOnPolylineWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is ready when New builds
    ''' the help URI from it.
    ''' </summary>
    Private HelpLocation As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' These geometry types are passed to LayerService.LoadLayers, and since only Polyline is
    ''' added, only polyline layers are offered.
    ''' </summary>
    Private geotypeList As List(Of GeoType)
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Dim HelpFile = "file:///" & HelpLocation & StringTable.Lookup(105450)
        helpBrowser.Navigate(HelpFile)
        ' The list must be filled before LoadInputLayers runs at the end of New, because that
        ' method reads it.
        geotypeList = New List(Of GeoType)
        geotypeList.Add(GeoType.Polyline)
        labMessage.Text = ""
        LoadInputLayers()
    End Sub
    ''' <summary>
    ''' Opens the chooser filtered to polyline items, remembers where the user browsed, then appends
    ''' the chosen layer to the combo and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As New ValbeLix()
            Dim inputPath = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(inputPath)
            fileDialog.Filter = AddressOf FilterForInputLayer
            Dim res = fileDialog.ShowDialog
            Dim gfi = fileDialog.GeoFileItem
            ' When the dialog hands back no item, the handler returns with the list and the saved
            ' path unchanged.
            If gfi Is Nothing Then Return
            Dim displayName = gfi.FullFeatureName
            ' A GeoPackage holds its layers inside one file, so that file is remembered; for other
            ' types the parent folder is remembered.
            If gfi.FileType = GeoFileType.GeoPackage Then
                AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(gfi.FullFileName)
            End If
            ' Add item to list box.
            Dim enn = cmbLay.Items.Add(displayName)
            Dim idx = cmbLay.Items.Count - 1
            ' Selecting the new entry changes the combo text, which fires cmbLay_TextChanged to
            ' refill the field lists and rerun UpdateStatus before the explicit call below.
            cmbLay.SelectedIndex = idx
            UpdateStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterForInputLayer(FI As FileItem) As Boolean
        If FI.GeoItem.GeoType = GeoType.Polyline Then
            Return True
        End If
        Return False
    End Function
    Private Function FilterForOutputLayer(FI As FileItem) As Boolean
        ' Only GeoPackage and Shapefile targets can be chosen as output.
        If FI.GeoItem.FileType = GeoFileType.GeoPackage Or FI.GeoItem.FileType = GeoFileType.Shapefile Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Picks the output location, and refuses to open the dialog until an input layer is named.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try

            If cmbLay.Text = String.Empty Then
                Dim Res = MsgBox("No Layer Specified", vbOKOnly, "Notice")
                Return
            End If
            Dim resultExists As Boolean
            Dim resultDirectoryExists As Boolean


            ' Display a file dialog. Ask for what directory and file name to save the result layer as.
            Dim fileDialog As New ValbeLix()
            Dim outputPath = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(outputPath)
            fileDialog.Filter = AddressOf FilterForOutputLayer
            Dim GeoFileItem As GeoFileItem = fileDialog.Save
            Dim strResultLayer As String
            If Not GeoFileItem Is Nothing Then
                If GeoFileItem.FileType = GeoFileType.GeoPackage Then
                    ' For a GeoPackage, the file path, a looked-up separator and the layer name
                    ' are joined into one layer reference.
                    strResultLayer = GeoFileItem.FullFileName & StringTable.Lookup(5310) & GeoFileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = GeoFileItem.FullFileName
                Else
                    strResultLayer = GeoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(GeoFileItem.FullFileName)
                End If
                ' When the directory check fails, the chosen name is kept; only a valid directory
                ' with a layer that fails IsLayerFileValid clears it after the message.
                resultDirectoryExists = PathValidator.IsValidPath(strResultLayer, StringTable.Lookup(1586))
                If resultDirectoryExists Then
                    resultExists = LayerService.IsLayerFileValid(strResultLayer)
                    If Not resultExists Then
                        Dim Res = MsgBox(StringTable.Lookup(45431) & strResultLayer, vbOKOnly)
                        strResultLayer = String.Empty
                    End If
                End If
            Else
                strResultLayer = String.Empty
            End If
            ' Any remaining value, including an empty one, goes through BuildResultPath; setting
            ' the text box then fires txtResult_TextChanged, so UpdateStatus runs twice.
            Dim resultPath = LayerService.BuildResultPath(strResultLayer)

            ' Set the path to user choice
            txtResult.Text = resultPath
            UpdateStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output on any error also disables Finish through txtResult_TextChanged.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Validates the input, runs the operation, and in every path ends by showing the shared
    ''' ResultDialog over this form and disposing the form.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' Call wrapped command.
        ' This is where the actual call to VelriVan library is made.
        Dim ets As New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inputLayer As String = cmbLay.Text
        Dim resultLayer As String = txtResult.Text
        Const applicationName As String = ""
        Dim errorMessage As String = ""
        ' On a failed selection check, the validator's message is shown and the form closes
        ' without running the operation.
        If Not InputValidator.CheckLayerSelection(inputLayer, errorMessage, applicationName) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim wizdlgres = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If

        ' If validation passed, let's call the command.

        Dim numPointsField As String
        Dim numPointsPerPolyline As Integer
        ' Exactly one mode carries meaning: field mode sends a count of 0 with a field name, fixed
        ' mode sends the count with an empty field name.
        If chkNumField.Checked Then
            numPointsField = cmbNumPointsField.Text
            numPointsPerPolyline = 0
        Else
            ' Finish is enabled only when this text is a positive whole number, so for example " 5
            ' " trims and converts to 5.
            numPointsPerPolyline = Convert.ToInt32(Trim(txtNumPoints.Text))
            numPointsField = String.Empty
        End If
        Dim minDistance As Double
        ' The minimum distance is not checked by UpdateStatus, so non-numeric text falls back to
        ' 0: "2.5" gives 2.5, while an empty box gives 0.
        If IsNumeric(txtMinDist.Text) Then
            minDistance = Convert.ToDouble(txtMinDist.Text)
        Else
            minDistance = 0
        End If
        ' The boundary field is passed as typed, including an empty string when none is chosen.
        Dim boundaryField = cmbBoundaryField.Text
        Dim lRet As Integer = ets.RandomPointsOnPolylines(inputLayer, resultLayer, numPointsPerPolyline, numPointsField, minDistance, boundaryField)
        ' A return of 0 means success; only then is the result path saved, otherwise the stored
        ' path is cleared.
        If lRet = 0 Then
            ' The execution of the command was successful.
            ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ' The execution of the command failed.
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The dialog opens at this form's top-left corner under the same owner, and the form
        ' closes only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
        Return


    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Field lists are rebuilt before the status check, so UpdateStatus sees the field combos
    ''' already cleared for the new layer.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        PopulateFieldsLists()
        UpdateStatus()
    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Runs its checks in a fixed order and stops at the first failure, which sets the message and
    ''' disables Finish: input named, input path valid, output named, then point count or field.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim inputLayerName = cmbLay.Text
        If Trim(inputLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If
        If Not PathValidator.IsValidPath(inputLayerName, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If
        ' The units label is refreshed only once the input layer has passed both checks.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inputLayerName)
        Dim outputLayerName = txtResult.Text
        If Trim(outputLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If
        Dim numPointsValue As Double
        Dim numPointsCount As Integer
        ' In field mode only a non-blank field name is required; the count box is ignored.
        If chkNumField.Checked Then
            If Trim(cmbNumPointsField.Text).Length = 0 Then
                labMessage.Text = "Select points field"
                cmdFinish.Enabled = False
                Return
            End If
        Else
            If IsNumeric(Trim(txtNumPoints.Text)) Then
                numPointsValue = Convert.ToDouble(Trim(txtNumPoints.Text))
                ' Both tests are needed, because IsNumeric accepts text Integer.TryParse rejects:
                ' "2.5" and "1e3" are numeric but fail TryParse, "0" passes TryParse but fails the
                ' > 0 test, and "3" passes both.
                If numPointsValue <= 0 OrElse Not Integer.TryParse(Trim(txtNumPoints.Text), numPointsCount) Then
                    labMessage.Text = "Set number of points > 0"
                    cmdFinish.Enabled = False
                    Return
                End If
            Else
                labMessage.Text = "Set number of points > 0"
                cmdFinish.Enabled = False
                Return

            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbNumPointsField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumPointsField.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Handles both text and selection changes, so picking a field from the list and typing one
    ''' both refresh the status.
    ''' </summary>
    Private Sub cmbNumPointsField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumPointsField.TextChanged, cmbNumPointsField.SelectedIndexChanged
        UpdateStatus()
    End Sub


    Private Sub cmbLay_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkNumField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateStatus()
    End Sub
    ''' <summary>
    ''' The returned Collection is 1-based, hence the loop from 1 to Count; a Nothing or empty
    ''' result leaves the combo empty, and any exception is shown in a message box.
    ''' </summary>
    Private Sub LoadInputLayers()
        Dim ftc As New Collection
        Try

            ftc = LayerService.LoadLayers(geotypeList)
            If ftc Is Nothing Then
                Return
            End If
            If ftc.Count <= 0 Then
                Return
            End If
            Dim nFeatureTypes As Integer
            nFeatureTypes = ftc.Count
            For i = 1 To nFeatureTypes
                cmbLay.Items.Add(ftc(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Both field combos get the same field names; an empty layer name returns before clearing,
    ''' which leaves the previous lists in place.
    ''' </summary>
    Private Sub PopulateFieldsLists()
        Dim inputLayerName = cmbLay.Text
        If inputLayerName.Length = 0 Then
            ' no input layer selected.
            Return
        End If

        cmbNumPointsField.Items.Clear()
        cmbNumPointsField.Text = ""
        cmbBoundaryField.Items.Clear()
        cmbBoundaryField.Text = ""
        Dim listOfFields As List(Of String) = FieldService.GetFieldNamesList(inputLayerName, StringTable.Lookup(8183), False)
        ' When no field list comes back, both combos stay empty after the clear above.
        If listOfFields Is Nothing Then
            Return
        End If
        For Each fld In listOfFields
            ' for any fields of interest here, loop and add to drop down.
            Dim enn = cmbNumPointsField.Items.Add(fld)
            cmbBoundaryField.Items.Add(fld)
        Next
    End Sub

    ''' <summary>
    ''' Shows only the control for the chosen count mode; the hidden one keeps its value, but
    ''' UpdateStatus and Finish read only the active mode.
    ''' </summary>
    Private Sub chkNumField_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumField.CheckedChanged
        If chkNumField.Checked Then
            txtNumPoints.Visible = False
            cmbNumPointsField.Visible = True
        Else
            txtNumPoints.Visible = True
            cmbNumPointsField.Visible = False
        End If
        UpdateStatus()
    End Sub

    Private Sub txtNumPoints_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumPoints.KeyPress
        Dim t As TextBox = sender
        Dim c As Char = e.KeyChar
        ' A True result from the filter marks the key as handled, which keeps the character out of
        ' the box.
        e.Handled = NativeMethods.FilterIntegerKeyChar(t, c)
    End Sub

    Private Sub txtNumPoints_TextChanged(sender As Object, e As EventArgs) Handles txtNumPoints.TextChanged
        UpdateStatus()
    End Sub

    Private Sub txtMinDist_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinDist.KeyPress
        Dim t As TextBox = sender
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(t, c, False)
    End Sub

    ''' <summary>
    ''' Changes here rerun UpdateStatus even though the minimum distance is not among its checks.
    ''' </summary>
    Private Sub txtMinDist_TextChanged(sender As Object, e As EventArgs) Handles txtMinDist.TextChanged
        UpdateStatus()
    End Sub
End Class
