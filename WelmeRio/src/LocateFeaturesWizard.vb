' Collects an input polyline layer, a reference layer (polyline, point or polygon), a route ID
' field, a tolerance and an output path, then runs a locate-features-along-routes operation and
' reports the outcome in the shared result dialog. The constructor fills both layer combos, and
' the browse buttons add further entries. Almost every control change funnels into
' CheckIODataLoad, which runs a fixed chain of checks and enables Finish only when all of them
' pass. The input and reference browsers read and write the same
' AppGlobals.Settings.inputDialogPath, so each one starts where the other last left off. Finish
' reads the controls, runs the operation, records or clears ResultStore's path, shows the result
' dialog, then closes and disposes the form.
Imports System.Windows.Forms.DialogResult
Imports System.IO
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App


Public Class LocateFeaturesWizard

    ' ==========================================================================================
    ' This wizard locates point features along measured routes.
    ' The result is written as features or as a route table.
    ' ==========================================================================================


    Private htmlBrFilePath As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers for the input combo; only Polyline, which
    ''' matches the IsGoodInPutLayer browse filter.
    ''' </summary>
    Private inGeoTypes As List(Of GeoType)
    ''' <summary>
    ''' Geometry types for the reference combo: Polyline, Point and Polygon, the same three that
    ''' IsGoodReferenceLayer accepts when browsing.
    ''' </summary>
    Private refGeoTypes As List(Of GeoType)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim htmlPath As String = StringTable.Lookup(26263) & htmlBrFilePath & StringTable.Lookup(71995)
        helpBrowser.Navigate(htmlPath)
        ' Both type lists must be built before the two Fill calls below, because those calls pass
        ' the lists to LayerService.LoadLayers.
        inGeoTypes = New List(Of GeoType)
        inGeoTypes.Add(GeoType.Polyline)
        refGeoTypes = New List(Of GeoType)
        refGeoTypes.Add(GeoType.Polyline)
        refGeoTypes.Add(GeoType.Point)
        refGeoTypes.Add(GeoType.Polygon)
        labMessage.Text = ""
        FillLayersCombo()
        FillRefLayersCombo()
    End Sub

#Region "Fill the comboboxes"
    ' Fill the layers comboBox
    Private Sub FillLayersCombo()
        Dim lyList As New Collection
        ' If loading fails, the error is shown in a message box, the combo is left empty, and the
        ' user can still browse for a layer.
        Try
            lyList = LayerService.LoadLayers(inGeoTypes)
            If Not lyList Is Nothing Then
                If lyList.Count > 0 Then
                    Dim ix As Integer
                    ' The result is a VB Collection, which is one-based, so the loop runs from 1
                    ' to Count rather than from 0.
                    For ix = 1 To lyList.Count
                        InputLayerCombo.Items.Add(lyList(ix))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Fill the references layers comboBox
    Private Sub FillRefLayersCombo()
        Dim lyList As New Collection
        Try
            ' Same steps as FillLayersCombo, but it uses the wider refGeoTypes list and fills
            ' cmbRefLay; a load error is shown and leaves that combo empty.
            lyList = LayerService.LoadLayers(refGeoTypes)
            If Not lyList Is Nothing Then
                If lyList.Count > 0 Then
                    Dim ix As Integer
                    For ix = 1 To lyList.Count
                        cmbRefLay.Items.Add(lyList(ix))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region


    ' Gets the input feature layer
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' Open the dialog form
            Dim fileDialog As New ValbeLix
            ' The starting folder is shared with the reference-layer browser, which reads and
            ' updates the same setting.
            Dim InputDialogPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(InputDialogPath)
            ' Only shows layers that have the required geometry
            fileDialog.Filter = AddressOf IsGoodInPutLayer
            fileDialog.ShowDialog()
            Dim fileItem As GeoFileItem = fileDialog.GeoFileItem
            If fileItem Is Nothing Then
                Exit Sub
            End If
            Dim lyrName As String = fileItem.FullFeatureName
            ' For a file geodatabase the geodatabase path itself is kept as the next start path;
            ' for any other type, the folder that holds the file is kept.
            Select Case fileItem.FileType
                Case GeoFileType.FileGDB  ' a coverage
                    AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
                Case Else
                    AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
            End Select
            ' Add the layer to the combo and select it
            InputLayerCombo.Items.Add(lyrName)
            Dim ix As Integer = InputLayerCombo.Items.Count - 1
            ' Setting SelectedIndex changes the combo text, which raises
            ' InputLayerCombo_TextChanged and rebuilds the route field list for the new layer.
            ' Browsing to the same layer twice adds a second entry.
            InputLayerCombo.SelectedIndex = ix
            CheckIODataLoad()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Filter routine to condition the dialog
    Private Function IsGoodInPutLayer(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function


    ' Filter routine to condition the output dialog
    Private Function IsGoodOutputFile(ByVal item As FileItem) As Boolean
        ' Output targets may be file geodatabases or shapefiles; Or evaluates both comparisons.
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or _
                item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

#Region "Get, delete and add the result layers"
    ' This sub selects the output directory and makes sure that the output does 
    ' not exist or the user wants to overwrite it
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be chosen before an input layer is named; the user is told and
            ' nothing else changes.
            If InputLayerCombo.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(71025), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim fileDialog As New ValbeLix
            Dim outputDialogPath As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(outputDialogPath)
            fileDialog.Filter = AddressOf IsGoodOutputFile
            ' Save returns Nothing when the user cancels, and the name then stays empty before it
            ' is passed to BuildResultPath.
            Dim fileItem As GeoFileItem = fileDialog.Save()
            Dim outputfileName As String
            If Not fileItem Is Nothing Then
                ' A geodatabase output is named by its feature name inside the geodatabase; a
                ' shapefile output is named by its file path.
                If fileItem.FileType = GeoFileType.FileGDB Then
                    outputfileName = fileItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    outputfileName = fileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
                End If
                ' If the name passes the path check, IsLayerFileValid must also accept it;
                ' otherwise the user is told and the name is cleared before the result path is
                ' built.
                Dim res As Boolean = PathValidator.IsValidPath(outputfileName, StringTable.Lookup(1586))
                If res Then
                    Dim ret As Boolean = LayerService.IsLayerFileValid(outputfileName)
                    If Not ret Then
                        MsgBox(StringTable.Lookup(45431) & outputfileName)
                        outputfileName = String.Empty
                    End If
                End If
            Else
                outputfileName = String.Empty
            End If
            Dim FulloutputFileName As String = LayerService.BuildResultPath(outputfileName)
            txtResult.Text = FulloutputFileName
            CheckIODataLoad()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the box can raise txtResult_TextChanged, so CheckIODataLoad keeps Finish
            ' disabled until a new output is chosen.
            txtResult.Text = String.Empty
        End Try
    End Sub



#End Region

    ' Executes the script that carries the analysis
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' The runner is created before any validation, with True as its only argument.
        Dim outRun As New CYVOVOOutRun(True)
        Dim inputLayer As String = InputLayerCombo.Text
        Dim referenceLayer As String = cmbRefLay.Text
        Dim RouteIDField As String = cmbRouteIdField.Text
        Dim resultLayer As String = txtResult.Text
        Dim paramString As String = String.Empty

        ' CheckLayerSelection can write a message into paramString. On failure, that message is
        ' shown in the result dialog and the wizard closes without running the operation.
        If Not InputValidator.CheckLayerSelection(inputLayer, paramString, referenceLayer) Then
            AppContext.MainForms.ResultDialog.labRes.Text = paramString
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Owner
            Dim res As DialogResult = AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim Tolerance As Double
        ' Non-numeric text falls back to 0. CheckIODataLoad allows such text only when the
        ' reference geometry type string equals StringTable.Lookup(9993), so 0 reaches the run
        ' only in that case.
        If IsNumeric(txtTolerance.Text) Then
            Tolerance = CDbl(txtTolerance.Text)
        Else
            Tolerance = 0
        End If

        Dim Table As Boolean
        ' The flag is the inverse of the Features option. Checked Features gives False (features
        ' are written); otherwise True (a route table is written).
        If opFeatures.Checked = True Then
            Table = False ' Features wil be generated
        Else
            Table = True ' Route Table  wil be generated
        End If

        Dim Attributes As Boolean
        Attributes = AttributesCheckBox.Checked
        ' Run the script
        Dim result As Integer = outRun.LocateFeaturesAlongRoutes(referenceLayer, inputLayer, _
                                                               resultLayer, RouteIDField, Tolerance, Table, Attributes)
        ' A return of 0 counts as success and stores the result path. Any other value clears
        ' ResultStore.ResultPath so no stale path survives a failed run.
        If result = 0 Then
            ResultStore.SaveResultPath(resultLayer)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852) ' successful
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502) ' error dataProc
        End If
        ' The dialog opens at the wizard's top-left corner with the wizard's owner. After it is
        ' dismissed, the wizard closes and disposes itself, so it cannot be reopened.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Owner
        Dim resultD As DialogResult = AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
    End Sub

    ' Close the wizard
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Only closes; unlike the Finish paths, there is no explicit Dispose here.
        Me.Close()
    End Sub

#Region "Check data loaded"
    ' Check if the input layer has been loaded
    Private Sub InputLayerCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputLayerCombo.SelectedIndexChanged
    End Sub

    ' Check if the input layer text has changed and is Ok
    Private Sub InputLayerCombo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputLayerCombo.TextChanged
        ' The field list is rebuilt for the new layer first, so the check that follows reads
        ' cmbRouteIdField against the current input.
        FindRouteFields()
        CheckIODataLoad()
    End Sub

    ' Check if the fields selectd are good and the result file name is OK
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckIODataLoad()
    End Sub

    ' Check if all parameters have been entered in the wizard
    Private Sub CheckIODataLoad()
        ' Each failed check sets one message, disables Finish and returns, so only the first
        ' problem is reported. Example: with a valid input and an empty output, the output message
        ' is shown even if the reference layer is also missing.
        Dim inputLayer As String = InputLayerCombo.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(71074) ' inputLayerMissing
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim res As Boolean = PathValidator.IsValidPath(inputLayer, StringTable.Lookup(1586))
        If Not res Then
            labMessage.Text = StringTable.Lookup(71121) ' invalid identification
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Called without the second argument, this is the existence test, unlike the form test
        ' just above.
        Dim Exists As Boolean = PathValidator.IsValidPath(inputLayer)
        If Not Exists Then
            MsgBox(StringTable.Lookup(71182)) ' layer does not exist, try again
            ' Clearing the text raises InputLayerCombo_TextChanged, which re-enters this method
            ' and then reports the missing-input message.
            InputLayerCombo.Text = String.Empty
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim resultLayer As String = txtResult.Text
        ' The output is only checked for blank text here; its validity was checked when it was
        ' chosen in cmdResult_Click.
        If Trim(resultLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796) ' to specify output
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim refLayer As String = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(71873) ' select reference layer
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The reference layer is checked for form only; there is no existence test like the one
        ' for the input layer.
        res = PathValidator.IsValidPath(refLayer, StringTable.Lookup(1586))
        If Not res Then
            labMessage.Text = StringTable.Lookup(71932) ' invalid identification
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(cmbRouteIdField.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(70324) ' Route ID field missing
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The route ID field is looked up in the input layer, not in the reference layer.
        Dim fieldExists As Boolean = FieldService.CheckFieldExistence(inputLayer, Trim(cmbRouteIdField.Text))
        If Not fieldExists Then
            labMessage.Text = StringTable.Lookup(71235) ' field does not exist
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The units label is refreshed from the input layer's spatial reference each time every
        ' earlier check passes.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inputLayer)
        Dim refGeoType As String = LayerService.GetLayerGeoType(refLayer)
        ' A positive numeric tolerance is required only when the reference geometry type string
        ' differs from StringTable.Lookup(9993). Example: "0" gives 0 and is rejected, "2.5"
        ' passes, and "abc" is rejected by IsNumeric.
        If refGeoType <> StringTable.Lookup(9993) Then

            If IsNumeric(Trim(txtTolerance.Text)) Then
                Dim svalue As Double = System.Convert.ToDouble(Trim(txtTolerance.Text))
                If svalue <= 0 Then
                    labMessage.Text = StringTable.Lookup(47655) ' invalid value for tolerance
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = StringTable.Lookup(47655) ' invalid value for tolerance

                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = String.Empty
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            ' Open the dialog form
            Dim fileDialog As New ValbeLix
            ' Uses the same start-path setting as the input browser and writes it back below, so
            ' both browsers follow the last folder visited.
            Dim InputDialogPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(InputDialogPath)
            ' Only shows layers that have the required geometry
            fileDialog.Filter = AddressOf IsGoodReferenceLayer
            fileDialog.ShowDialog()
            Dim fileItem As GeoFileItem = fileDialog.GeoFileItem
            If fileItem Is Nothing Then
                Exit Sub
            End If
            Dim lyrName As String = fileItem.FullFeatureName
            If fileItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
            End If
            ' Add the layer to the combo and select it
            cmbRefLay.Items.Add(lyrName)
            Dim ix As Integer = cmbRefLay.Items.Count - 1
            ' Changing the selection raises cmbRefLay_TextChanged, so the checks also run before
            ' the explicit call below.
            cmbRefLay.SelectedIndex = ix
            CheckIODataLoad()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Filter routine to condition the dialog
    Private Function IsGoodReferenceLayer(ByVal item As FileItem) As Boolean
        ' The reference layer may be a polyline, point or polygon layer; Or evaluates all three
        ' comparisons.
        Return item.GeoItem.GeoType = GeoType.Polyline Or _
                item.GeoItem.GeoType = GeoType.Point Or _
                item.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        CheckIODataLoad()
    End Sub

#End Region

#Region "Tolerance value"
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim value As TextBox = sender
        Dim kc As Char = e.KeyChar
        ' The key is suppressed when FilterKeyChar returns True, because that value is assigned to
        ' e.Handled.
        e.Handled = NativeMethods.FilterKeyChar(value, kc, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        CheckIODataLoad()
    End Sub

#End Region

#Region "Get Route ID Fields"

    Private Sub FindRouteFields()
        ' The field combo is emptied even when no layer is named, so fields from a previous layer
        ' are never offered.
        cmbRouteIdField.Items.Clear()
        Dim inputLayer As String = InputLayerCombo.Text
        If inputLayer.Length = 0 Then
            Return
        End If
        ' Field names come from the input layer, with a looked-up string and False passed to the
        ' lookup; a Nothing result leaves the combo empty.
        Dim inputFields As List(Of String) = FieldService.GetFieldNamesList(inputLayer, StringTable.Lookup(8196), False)
        If inputFields Is Nothing Then
            Return
        End If
        For Each onefield As String In inputFields
            cmbRouteIdField.Items.Add(onefield)
        Next
    End Sub

    Private Sub cmbRouteIdField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRouteIdField.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' This handles both TextChanged and SelectedIndexChanged, so picking a field can run
    ''' CheckIODataLoad more than once. The empty handler above is also bound to
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbRouteIdField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRouteIdField.TextChanged, cmbRouteIdField.SelectedIndexChanged
        CheckIODataLoad()
    End Sub


#End Region


    ''' <summary>
    ''' Without a Handles clause, this runs only if it is attached with AddHandler; the body is
    ''' empty.
    ''' </summary>
    Private Sub AttributesCheckBox_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Re-runs the checks, although the Table and Features options are not part of any check in
    ''' CheckIODataLoad; it runs only if attached with AddHandler.
    ''' </summary>
    Private Sub opTable_CheckedChanged(sender As Object, e As EventArgs)
        CheckIODataLoad()
    End Sub

    ''' <summary>
    ''' Same as opTable_CheckedChanged: the Features option only affects the Table flag read in
    ''' cmdFinish_Click.
    ''' </summary>
    Private Sub opFeatures_CheckedChanged(sender As Object, e As EventArgs)
        CheckIODataLoad()
    End Sub

    ''' <summary>
    ''' A shared handler for output-option changes that only re-runs the checks; like the two above,
    ''' it has no Handles clause.
    ''' </summary>
    Private Sub OutputOption_Changed(sender As Object, e As EventArgs)
        CheckIODataLoad()
    End Sub
End Class
