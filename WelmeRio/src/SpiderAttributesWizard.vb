' Collects the settings for a spider-diagram attribute link and runs it through AlneRix: a polygon
' input layer, a reference layer of polygon, point, polyline or multipoint geometry, an output
' path, a positive tolerance, and one link field on each layer. The layer combos are filled when
' the form is built and from browse dialogs. Every edit to a relevant control reruns controlbox,
' which shows the first problem it finds and enables Finish only when all checks pass. Finish runs
' the tool, records or clears the result path, and shows the shared result dialog before closing
' and disposing the form.
Imports GeoCore
Imports GeoCore.Tools
Imports System.Web
Imports System.IO
Imports System.Math

Imports AlneRix
Public Class SpiderAttributesWizard
    ''' <summary>
    ''' Built when the field is initialised, before the constructor body runs: the workspace
    ''' directory followed by the help folder resource, used to form the local help URL.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & cNetRes.SpiderAttributesWizard_Help

    ''' <summary>
    ''' Geometry types offered for the input combo; this list and lyr_1_filter must accept the same
    ''' types, or loaded and browsed layers will disagree.
    ''' </summary>
    Private _lyr_1_allowed_types As List(Of GeoType)
    ''' <summary>
    ''' Geometry types offered for the reference combo, matching the four types that lyr_2_filter
    ''' accepts.
    ''' </summary>
    Private _lyr_2_allowed_types As List(Of GeoType)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()



        ' Points the embedded browser at the help index page through a file URL, so the help
        ' folder must exist on local disk.
        Dim localHelpPath As String = "file://" & helpPath & cNetRes.Common_index_html
        helpBrowser.Navigate(localHelpPath)

        'input layer allowed  types
        _lyr_1_allowed_types = New List(Of GeoType)
        _lyr_1_allowed_types.Add(GeoType.Polygon)

        'reference layer allowed  types
        _lyr_2_allowed_types = New List(Of GeoType)
        _lyr_2_allowed_types.Add(GeoType.Polygon)
        _lyr_2_allowed_types.Add(GeoType.Point)
        _lyr_2_allowed_types.Add(GeoType.Polyline)
        _lyr_2_allowed_types.Add(GeoType.Multipoint)

        Me.labMessage.Text = ""
        ' Errors while loading are shown in a message box, and a failure leaves the combo empty.
        loadLayersFromGH()
        ' Each load catches its own exceptions, so a failure in the input list does not stop the
        ' reference list from loading.
        loadLayersFromGH_2()
    End Sub
    ''' <summary>
    ''' Fills the input combo with the layers that LayerService returns for the polygon-only type
    ''' list. The returned Collection is 1-based, hence the loop from 1 to Count. A Nothing or empty
    ''' result adds nothing.
    ''' </summary>
    Private Sub loadLayersFromGH()
        Dim theLayers As New Collection
        Try
            theLayers = App.LayerService.LoadLayers(_lyr_1_allowed_types)
            If Not theLayers Is Nothing Then
                Select Case True
                    Case theLayers.Count > 0
                        For j As Integer = 1 To theLayers.Count
                            Me.cmbLay.Items.Add(theLayers(j))
                        Next
                    Case Else
                        'no layers
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as loadLayersFromGH but for the reference combo, using the wider type list.
    ''' </summary>
    Private Sub loadLayersFromGH_2()
        Dim theLayers As New Collection
        Try
            theLayers = App.LayerService.LoadLayers(_lyr_2_allowed_types)
            If Not theLayers Is Nothing Then
                Select Case True
                    Case theLayers.Count > 0
                        For j As Integer = 1 To theLayers.Count
                            Me.cmbRefLay.Items.Add(theLayers(j))
                        Next
                    Case Else
                        'no layers
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "FILES MANAGEMENT"
    ''' <summary>
    ''' Lets the user browse for an input layer. The dialog opens at the shared input folder and
    ''' shows only polygon items; cancelling yields no item and leaves everything unchanged.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim curItem As GeoCore.GeoFileItem
            Dim layerName As String
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim pathii As String
            pathii = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(pathii)

            fileDialog.Filter = AddressOf lyr_1_filter
            fileDialog.ShowDialog()
            curItem = fileDialog.GeoFileItem
            If curItem Is Nothing Then
                Exit Sub
            End If
            layerName = curItem.FullFeatureName

            ' For a file geodatabase the geodatabase path itself is remembered; for other files
            ' their folder is. The next browse from either layer button opens there, because both
            ' use inputDialogPath.
            If curItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = curItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(curItem.FullFileName)
            End If


            ' The browsed layer is appended without a duplicate check, so browsing the same layer
            ' twice lists it twice. Selecting it changes the combo text, which also triggers field
            ' loading and validation through cmbLay_TextChanged.
            Me.cmbLay.Items.Add(layerName)
            Dim indx As Integer = Me.cmbLay.Items.Count - 1

            Me.cmbLay.SelectedIndex = indx
            controlbox()
        Catch ex As Exception
            Dim mmm As MsgBoxResult
            mmm = MsgBox(ex.Message)
        End Try
    End Sub

    Private Function lyr_1_filter(e As FileItem) As Boolean
        Return (e.GeoItem.GeoType = GeoType.Polygon)
    End Function

    ''' <summary>
    ''' Output targets are limited to file geodatabases and shapefiles, with no geometry
    ''' restriction.
    ''' </summary>
    Private Function result_filter(e As FileItem) As Boolean
        Return (e.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or e.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Picks the output location. An input layer must be chosen first. A cancelled save dialog
    ''' still reaches BuildResultPath with an empty string, so the textbox shows whatever that
    ''' returns for empty input.
    ''' </summary>
    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            If Me.cmbLay.Text = String.Empty Then
                Dim mmm As MsgBoxResult
                mmm = MsgBox(cNetRes.common_msg_youMustEnter, , cNetRes.common_word_Error)
                Exit Sub
            End If


            Dim layerFile As String
            Dim layerName As String
            Dim writable As Boolean
            Dim layerExists As Boolean

            Dim curItem As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix

            Dim pathii As String
            pathii = App.AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(pathii)

            'assign the filter
            fileDialog.Filter = AddressOf result_filter

            curItem = fileDialog.Save()
            If curItem Is Nothing Then
                layerFile = String.Empty
            Else
                ' Inside a geodatabase the feature name is used as the layer path; for a shapefile
                ' it is the full file path. Either way the remembered output folder is updated as
                ' in the input browse.
                If curItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    layerName = curItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = curItem.FullFileName
                Else
                    layerName = curItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(curItem.FullFileName)
                End If

                layerFile = layerName
                ' Only when IsValidPath accepts the chosen path is writability checked; a target
                ' that is not writable is reported and reset to empty before the result path is
                ' built.
                layerExists = App.PathValidator.IsValidPath(layerFile, App.StringTable.Lookup(1586))

                If layerExists Then

                    writable = App.LayerService.IsLayerFileValid(layerFile)

                    If writable = False Then
                        MsgBox(cNetRes.qGis_msg_layerIsNotWritable & layerFile)
                        layerFile = String.Empty
                    End If
                End If

            End If
            'assign the outpput
            Dim rslt As String = App.LayerService.BuildResultPath(layerFile)

            ' Setting the text fires txtResult_TextChanged, which already calls controlbox, so the
            ' explicit call below repeats the validation.
            Me.txtResult.Text = rslt
            'control the box 
            controlbox()
        Catch ex As Exception

            Dim mmm As MsgBoxResult
            mmm = MsgBox(ex.Message)
            ' Clearing the result on any error makes controlbox disable Finish.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the link using the current control values. It always ends by showing the shared result
    ''' dialog and then closing and disposing this form, so the wizard cannot be reopened from the
    ''' same instance.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, cNetRes.SpiderAttributesWizard_caption)
        Dim input_layer As String
        Dim input_ref_layer As String
        Dim result_layer As String
        Dim msgRes As String = ""
        Dim tolerance As Double
        Dim center_link_name As String
        Dim destination_link_name As String
        Dim checkSrs As Boolean

        input_layer = Me.cmbLay.Text
        input_ref_layer = Me.cmbRefLay.Text
        result_layer = Me.txtResult.Text

        ' If the layer pair is rejected, the validator's message is shown and the wizard ends
        ' without running the tool.
        If Not App.InputValidator.CheckLayerSelection(input_layer, msgRes, input_ref_layer) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = msgRes
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner


            Dim res As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        tolerance = Convert.ToDouble(Me.txtTolerance.Text)
        center_link_name = Me.cmbCentersLink.Text
        destination_link_name = Me.cmbDestinationLinkField.Text
        ' The same checkbox chooses which layer's linear units lblUnits shows, so the tolerance is
        ' entered in those units.
        checkSrs = Me.chkKeepSourceSref.Checked
        ' A return value of 0 is the only outcome treated as success; any other value clears the
        ' stored result path.
        Dim ret As Integer = outRun.SpiderDiagramAttributeLink(input_layer, input_ref_layer, result_layer, center_link_name, destination_link_name, tolerance, checkSrs)
        If ret = 0 Then
            App.ResultStore.SaveResultPath(result_layer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = cNetRes.common_msg_layerCreatedSuccessfully
        Else
            App.ResultStore.ResultPath = ""
            ' Concat over a one-element array yields that single resource string.
            App.AppContext.MainForms.ResultDialog.labRes.Text = System.String.Concat(New String() {cNetRes.common_msg_execution_stopped_amountOfCharacters})
        End If
        ' The dialog opens at this form's top-left corner and takes this form's owner, so it sits
        ' where the wizard was.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub
    ''' <summary>
    ''' Only closes the form; unlike Finish, it does not call Dispose explicitly.
    ''' </summary>
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region

    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reloads the centre field choices for the newly named layer before validating, so the list
    ''' never offers fields from the previous layer.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        load_cmbCentersLink()
        controlbox()
    End Sub


    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        controlbox()
    End Sub

    ''' <summary>
    ''' Validates in a fixed order and stops at the first failure, writing its message to labMessage
    ''' and disabling Finish. The order is: input non-empty and valid, result non-empty, reference
    ''' non-empty and valid, tolerance, centre field present on the input layer, destination field
    ''' present on the reference layer. Passing every check clears the message and enables Finish.
    ''' </summary>
    Private Sub controlbox()
        Dim input_layer As String = Me.cmbLay.Text

        Select Case True
            Case Trim(input_layer).Length = 0
                Me.labMessage.Text = cNetRes.input_layer_not_selected
                Me.cmdFinish.Enabled = False
                Exit Sub
        End Select
        Dim layerFile As String = input_layer
        Dim result_layer As String
        Dim base As String
        Dim toleranceval As Double


        If Not App.PathValidator.IsValidPath(layerFile, App.StringTable.Lookup(1586)) Then
            Me.labMessage.Text = cNetRes.common_msg_layerIsNotOnGHOrNotFound
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        result_layer = Me.txtResult.Text
        'RESULT LAYER is not empty
        Select Case True
            Case Trim(result_layer).Length = 0
                Me.labMessage.Text = ALL_OUTPUT_USAGE.result_lay_not_selected
                Me.cmdFinish.Enabled = False
                Exit Sub
        End Select

        'reference layer
        base = Me.cmbRefLay.Text

        Select Case True
            Case Trim(Me.cmbRefLay.Text).Length = 0
                Me.labMessage.Text = cNetRes.base_layer_not_selected
                Me.cmdFinish.Enabled = False
                Exit Sub
        End Select

        If Not App.PathValidator.IsValidPath(base, App.StringTable.Lookup(1586)) Then
            Me.labMessage.Text = App.StringTable.Lookup(47584)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed as soon as both layers pass validation, before the later
        ' checks, so it can update even while Finish stays disabled.
        If Me.chkKeepSourceSref.Checked Then
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(input_layer)
        Else
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(base)
        End If

        ' Examples: "2.5" passes; "0" and "-1" are numeric but not positive; "abc" is not numeric.
        ' Both failure paths show the same message.
        If IsNumeric(Trim(Me.txtTolerance.Text)) Then
            toleranceval = Convert.ToDouble(Trim(Me.txtTolerance.Text))
            If toleranceval <= 0 Then
                Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_toleranceHasNotAValidValue
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_toleranceHasNotAValidValue
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(Me.cmbCentersLink.Text).Length = 0 Then
            Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_selectSourceLinkField
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The field name is trimmed before the existence check, so surrounding spaces typed in the
        ' combo do not cause a mismatch.
        If Not App.FieldService.CheckFieldExistence(input_layer, Trim(Me.cmbCentersLink.Text)) Then
            Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_sourceLinkFieldIsNotOnlayer
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(Me.cmbDestinationLinkField.Text).Length = 0 Then
            Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_selectDestinationLinkField
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.FieldService.CheckFieldExistence(base, Trim(Me.cmbDestinationLinkField.Text)) Then
            Me.labMessage.Text = cNetRes.SpiderAttributesWizard_msg_destinationLinkFieldIsNotOnlayer
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Browse for the reference layer. It mirrors cmdInputLayer_Click but uses the wider filter and
    ''' fills cmbRefLay; it shares and updates the same inputDialogPath.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim curItem As GeoCore.GeoFileItem
            Dim layerName As String
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim pathii As String
            pathii = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(pathii)

            fileDialog.Filter = AddressOf lyr_2_filter
            fileDialog.ShowDialog()
            curItem = fileDialog.GeoFileItem
            If curItem Is Nothing Then
                Exit Sub
            End If
            layerName = curItem.FullFeatureName



            If curItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = curItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(curItem.FullFileName)
            End If


            ' As with the input combo, the entry is appended without a duplicate check. Selecting
            ' it triggers cmbRefLay_TextChanged, which loads the destination fields.
            Me.cmbRefLay.Items.Add(layerName)
            Dim indx As Integer = Me.cmbRefLay.Items.Count - 1

            Me.cmbRefLay.SelectedIndex = indx

            controlbox()
        Catch ex As Exception
            Dim mmm As MsgBoxResult
            mmm = MsgBox(ex.Message)
        End Try
    End Sub

    Private Function lyr_2_filter(e As FileItem) As Boolean
        Return (e.GeoItem.GeoType = GeoType.Polygon Or
                e.GeoItem.GeoType = GeoType.Point Or
                e.GeoItem.GeoType = GeoType.Polyline Or
                e.GeoItem.GeoType = GeoType.Multipoint)
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Reloads the destination field choices for the new reference layer, then revalidates.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbRefLay.TextChanged
        load_cmbDestinationLinkField()
        controlbox()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim txtB As TextBox = sender
        Dim keyChar As Char
        keyChar = e.KeyChar
        ' FilterKeyChar's result becomes Handled, and a True result stops the key from reaching
        ' the textbox.
        e.Handled = App.NativeMethods.FilterKeyChar(txtB, keyChar, False)


    End Sub

    Private Sub txtTolerance_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTolerance.TextChanged
        controlbox()
    End Sub

    ''' <summary>
    ''' Refreshes the units label only when both layers are named and pass IsValidPath. Errors are
    ''' swallowed, leaving the label as it was. It does not call controlbox, so Finish keeps its
    ''' current state.
    ''' </summary>
    Private Sub chkKeepBaseSref_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(Me.cmbLay.Text).Length = 0 Or Trim(Me.cmbRefLay.Text).Length = 0 Then Exit Sub

            Dim srcLay As String = Me.cmbLay.Text
            Dim refLayer As String = Me.cmbRefLay.Text

            If Not App.PathValidator.IsValidPath(srcLay, App.StringTable.Lookup(1586)) Then
                Exit Sub
            End If

            If Not App.PathValidator.IsValidPath(refLayer, App.StringTable.Lookup(1586)) Then
                Exit Sub
            End If

            If Me.chkKeepSourceSref.Checked Then
                Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(srcLay)
            Else
                Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(refLayer)
            End If

        Catch ex As Exception

        End Try
    End Sub


#Region "CENTERS LINK"
    ''' <summary>
    ''' Clears and refills the centre field list from the input layer. An empty layer name or a
    ''' Nothing field list leaves the list empty.
    ''' </summary>
    Private Sub load_cmbCentersLink()
        Me.cmbCentersLink.Items.Clear()
        Dim inputLayer As String
        inputLayer = Me.cmbLay.Text

        If inputLayer.Length = 0 Then Exit Sub
        Dim links As List(Of String)

        links = App.FieldService.GetFieldNamesList(inputLayer, cNetRes.common_str_NameV, False)

        If links Is Nothing Then Exit Sub

        Dim lnk As String
        For Each lnk In links
            Me.cmbCentersLink.Items.Add(lnk)
        Next
    End Sub


    Private Sub cmbCentersLink_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCentersLink.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Bound to both TextChanged and SelectedIndexChanged, so picking an item from the list can run
    ''' controlbox twice. This is harmless because controlbox only recomputes state.
    ''' </summary>
    Private Sub cmbCentersLink_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbCentersLink.TextChanged, cmbCentersLink.SelectedIndexChanged
        controlbox()
    End Sub

#End Region

#Region "DESTINATION LINK"
    ''' <summary>
    ''' Same as load_cmbCentersLink, but reads the reference layer and fills the destination field
    ''' list.
    ''' </summary>
    Private Sub load_cmbDestinationLinkField()
        Me.cmbDestinationLinkField.Items.Clear()
        Dim inputLayer As String
        inputLayer = Me.cmbRefLay.Text

        If inputLayer.Length = 0 Then Exit Sub
        Dim links As List(Of String)

        links = App.FieldService.GetFieldNamesList(inputLayer, cNetRes.common_str_NameV, False)

        If links Is Nothing Then Exit Sub

        Dim lnk As String
        For Each lnk In links
            Me.cmbDestinationLinkField.Items.Add(lnk)
        Next
    End Sub

    Private Sub cmbDestinationLinkField_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbDestinationLinkField.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Like the centre field handler, this reacts to both events so typed and picked field names
    ''' are both validated.
    ''' </summary>
    Private Sub cmbDestinationLinkField_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbDestinationLinkField.TextChanged, cmbDestinationLinkField.SelectedIndexChanged
        controlbox()
    End Sub
#End Region

End Class
