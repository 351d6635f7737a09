' A wizard form that collects an input polygon layer, a reference polygon layer, an output
' location and a grid of field/option rows, then passes them to CYVOVOOutRun.TransferAttributes.
' At start-up both combo boxes are filled from already loaded polygon layers, and the browse
' buttons can add more through the ValbeLix dialog, writing the last-used folder back into the
' application settings. Changes to the input, reference or result, and edits made through the
' popup list, re-run fOKToProceed, which alone decides whether Finish is enabled and what the
' status label says. Choosing a reference layer clears the grid and reloads its field list;
' picking a field adds a grid row with a default option that can be changed by clicking the second
' column. Finish validates the selections, flattens the grid into a pairing string, runs the
' transfer and reports through the shared result dialog before closing the wizard.
Option Strict Off
Option Explicit On

Imports AlneRix
Imports MelroDor
Imports GeoCore
Imports GeoCore.Tools

Public Class TransferPolygonAttributesWizard
    Inherits System.Windows.Forms.Form

    Dim mstrHtml As String = App.AppContext.Workspace.Info.DirectoryPath & msHELP_HTML2
    ''' <summary>
    ''' Geometry types passed to LoadLayers. The constructor puts only Polygon in each list, so both
    ''' combos start with polygon layers only.
    ''' </summary>
    Dim mcolInputLayers As List(Of GeoType)
    Dim mcolCurRefLayers As List(Of GeoType)
    Dim mbFieldInit As Boolean = False
    ''' <summary>
    ''' Grid cell recorded by the last CellClick. The popup list handlers write their choice back to
    ''' this cell, so they depend on a cell click having happened first.
    ''' </summary>
    Dim mLastColInd As Integer
    Dim mLastRowInd As Integer
    ''' <summary>
    ''' Dataset of the input layer, refreshed by fOKToProceed each time the input layer passes its
    ''' path check.
    ''' </summary>
    Dim mstrResultDS As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim HtmlFile As String = "File://" & mstrHtml & App.StringTable.Lookup(88244)
        'Add any initialization after the InitializeComponent() call
        helpBrowser.Navigate(HtmlFile)

        'Form initialization
        mcolInputLayers = New List(Of GeoType)
        mcolInputLayers.Add(GeoType.Polygon)

        mcolCurRefLayers = New List(Of GeoType)
        mcolCurRefLayers.Add(GeoType.Polygon)

        labMessage.Text = ""
        mstrResultDS = String.Empty
        ' The combos are filled after the label and result field are reset, so the loaded layers
        ' are listed before the user can act.
        fIniCombo()
        fIniRefCombo()

    End Sub

    ''' <summary>
    ''' Fills the input combo from the loaded layers matching mcolInputLayers. The returned
    ''' Collection is 1-based, hence the loop from 1 to Count. A Nothing or empty collection adds
    ''' nothing, and an exception is shown in a message box, leaving the items added so far.
    ''' </summary>
    Private Sub fIniCombo()
        Dim colList As New Collection
        Try
            colList = App.LayerService.LoadLayers(mcolInputLayers)
            If Not (colList Is Nothing) Then
                Select Case colList.Count
                    Case Is > 0
                        For c As Integer = 1 To colList.Count
                            cmbLay.Items.Add(colList(c))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as fIniCombo, but fills the reference combo from mcolCurRefLayers.
    ''' </summary>
    Private Sub fIniRefCombo()
        Dim colList As New Collection
        Try
            colList = App.LayerService.LoadLayers(mcolCurRefLayers)
            If Not (colList Is Nothing) Then
                Select Case colList.Count
                    Case Is > 0
                        For c As Integer = 1 To colList.Count
                            cmbRefLay.Items.Add(colList(c))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim ofrmOpen As New ValbeLix
            'get current path of form dataset 
            Dim strCurrPath As String = App.AppGlobals.Settings.inputDialogPath
            Dim diaRes As New DialogResult
            'the path of ValbeLix will be set to the last-used path in the application
            ofrmOpen.SetPath(strCurrPath)

            ' The open dialog lists only items whose geometry type is Polygon.
            ofrmOpen.Filter = AddressOf fFil
            diaRes = ofrmOpen.ShowDialog
            Dim pFileItem As GeoFileItem = ofrmOpen.GeoFileItem
            ' The DialogResult is not checked; a Nothing selection ends the handler with nothing
            ' changed.
            If pFileItem Is Nothing Then Exit Sub
            Dim layername As String = pFileItem.FullFeatureName
            ' last-used path of ValbeLix is put back into the application settings
            If pFileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = pFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(pFileItem.FullFileName)
            End If
            ' The name is appended even if already listed, then selected. Selecting it changes the
            ' combo text, which raises TextChanged and so clears the reference layer text.
            cmbLay.Items.Add(layername)
            Dim lastind As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = lastind
            fOKToProceed()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function fFil(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return ((item.GeoItem.GeoType = GeoType.Polygon))
    End Function

    ''' <summary>
    ''' Save-dialog filter: accepts items by storage format, file geodatabase or shapefile, not by
    ''' geometry type.
    ''' </summary>
    Private Function fFilPolygon(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    'Get Result Layer by user's input
    Private Sub cmdResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResult.Click
        Try
            Dim strResultLayer As String
            ' A result can only be chosen after an input layer has been entered.
            If cmbLay.Text = String.Empty Then
                Dim Reply As MsgBoxResult
                Reply = MsgBox(My.Resources.MsgPickInput, MsgBoxStyle.OkOnly, My.Resources.strTitle)
                Exit Sub
            End If

            'Browse for folders and/or files only
            Dim ofrmOpen As New ValbeLix
            Dim strResPath As String = App.AppGlobals.Settings.outputDialogPath
            'the path of ValbeLix will be set to the last-used path in the application
            ofrmOpen.SetPath(strResPath)
            'Pass a reference to filter function used by the dialog. 
            ofrmOpen.Filter = AddressOf fFilPolygon
            'Display the save dialog
            Dim pGeoFileItem As GeoFileItem = ofrmOpen.Save
            'Get the full path name of the selected layer, or text typed in File Name by the user.
            If Not (pGeoFileItem Is Nothing) Then
                ' A geodatabase result is named by its feature name inside the geodatabase; a
                ' shapefile result by its full file name.
                If pGeoFileItem.FileType = GeoFileType.FileGDB Then
                    strResultLayer = pGeoFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = pGeoFileItem.FullFileName
                Else 'shapefile
                    strResultLayer = pGeoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(pGeoFileItem.FullFileName)
                End If


                ' Only when the path passes IsValidPath but IsLayerFileValid returns False is the
                ' user shown MsgLayerExist and the result cleared; a path that fails IsValidPath
                ' is kept as chosen.
                If App.PathValidator.IsValidPath(strResultLayer, App.StringTable.Lookup(1586)) = True Then
                    If App.LayerService.IsLayerFileValid(strResultLayer) = False Then
                        Dim Reply As MsgBoxResult
                        Reply = MsgBox(My.Resources.MsgLayerExist & strResultLayer, MsgBoxStyle.OkOnly)
                        strResultLayer = String.Empty
                    End If
                End If
            Else
                strResultLayer = String.Empty
            End If

            ' BuildResultPath runs even on an empty result. Setting txtResult.Text raises
            ' TextChanged, so fOKToProceed runs twice here.
            Dim strFinalRes As String = App.LayerService.BuildResultPath(strResultLayer)
            txtResult.Text = strFinalRes
            fOKToProceed()
        Catch ex As Exception
            ' On any error the result box is emptied, which keeps Finish disabled through
            ' txtResult_TextChanged.
            Dim Reply1 As MsgBoxResult
            Reply1 = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click
        Dim pOut As CYVOVOOutRun
        pOut = New CYVOVOOutRun(True, "TA_WIZARD")

        Dim inputLayer As String = Me.cmbLay.Text
        Dim refLayer As String = Me.cmbRefLay.Text
        Dim strResultLayer As String = Me.txtResult.Text
        Dim errorString As String = ""
        ' If CheckLayerSelection fails, its error text is shown modally in the shared result
        ' dialog, placed at the wizard's top-left and owned by the wizard's owner. The wizard is
        ' then closed and disposed, so the user must open it again.
        If Not App.InputValidator.CheckLayerSelection(inputLayer, errorString, refLayer) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorString
            App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        'populating Dictionary from the AttributeFlexGrid
        Dim newDic As New Dictionary(Of String, String) 'Output, Reference
        Dim FieldPairingString As String = String.Empty
        ' Every grid row from 0 to RowCount - 1 is read: column 0 holds the field name, column 1
        ' the chosen option.
        Dim n As Integer = Me.pFlexGrid.RowCount - 1

        For i As Integer = 0 To n
            Dim Repaired As String = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString
            Dim Refield As String = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString
            ' Len used as a condition: a row whose second column is empty is skipped.
            If Len(Refield) Then
                ' A repeated field name keeps only its first row; the dictionary serves as the
                ' duplicate check.
                If newDic.ContainsKey(Repaired) = False Then
                    newDic.Add(Repaired, Refield)
                    ' Rows ("AREA", A) and ("NAME", B) give AREA, field separator, A, pair
                    ' separator, NAME, field separator, B, pair separator, so the string ends with
                    ' a pair separator.
                    FieldPairingString = FieldPairingString & Repaired & gcsFIELDSEPARATOR & Refield & gcsPAIRSEPARATOR
                End If
            End If
        Next


        ' Argument order is reference layer, input layer, result, pairing string; a return code of
        ' 0 is taken as success.
        Dim intCode As Integer = pOut.TransferAttributes(refLayer, inputLayer, strResultLayer, FieldPairingString)


        ' On success the result path is saved for later use; otherwise the stored result path is
        ' cleared.
        If intCode = 0 Then
            'write result layer to user variable
            App.ResultStore.SaveResultPath(strResultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.MsgCleanUp
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.MsgNoCleanUp
        End If
        ' The result dialog is placed and owned as in the validation-failure branch above.
        App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' The wizard closes and disposes whatever the outcome.
        Me.Close()
        Me.Dispose()
    End Sub



    'Close the window
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' Closes without the explicit Dispose that the Finish paths call.
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.TextChanged
        ' Changing the input clears the reference text, which in turn clears the grid and reloads
        ' the field list through cmbRefLay_TextChanged.
        cmbRefLay.Text = ""
        fOKToProceed()
    End Sub

    'Recheck the input when the result name changes.
    Private Sub txtResult_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResult.TextChanged
        fOKToProceed()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure sets the message and disables Finish:
    ''' input empty, input path invalid, result empty, reference empty, reference path invalid.
    ''' Example: a valid input with both result and reference blank shows MsgSelResult, and the
    ''' reference is never checked. Finish is enabled only when all five pass.
    ''' </summary>
    Private Sub fOKToProceed()
        Dim strResIn As String = cmbLay.Text
        If Trim(strResIn).Length = 0 Then
            labMessage.Text = My.Resources.MsgPickInput
            cmdFinish.Enabled = False
        Else
            If Not App.PathValidator.IsValidPath(strResIn, App.StringTable.Lookup(1586)) Then
                labMessage.Text = My.Resources.MsgInputNotExist
                cmdFinish.Enabled = False
            Else
                ' Refreshed as soon as the input passes, even if a later check fails.
                mstrResultDS = App.LayerService.GetDatasetFromLayer(strResIn)
                'Check if txtResult is empty
                Dim strCutLay As String = txtResult.Text
                If Trim(strCutLay).Length = 0 Then
                    labMessage.Text = My.Resources.MsgSelResult
                    cmdFinish.Enabled = False
                Else
                    Dim strRefLayer As String = cmbRefLay.Text
                    If Trim(cmbRefLay.Text).Length = 0 Then
                        ' These two messages are literal English text, while the others come from
                        ' resources.
                        labMessage.Text = "Select the reference layer"
                        cmdFinish.Enabled = False
                    ElseIf Not App.PathValidator.IsValidPath(strRefLayer, App.StringTable.Lookup(1586)) Then
                        labMessage.Text = "The selected reference layer does not exist"
                        cmdFinish.Enabled = False
                    Else
                        labMessage.Text = ""
                        cmdFinish.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the input browse, but it fills the reference combo. It reads and writes the
    ''' same inputDialogPath setting, so both dialogs open at the folder last used by either.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim ofrmOpen As New ValbeLix
            'get current path of form dataset 
            Dim strCurrPath As String = App.AppGlobals.Settings.inputDialogPath
            Dim diaRes As New DialogResult
            'the path of ValbeLix will be set to the last-used path in the application
            ofrmOpen.SetPath(strCurrPath)

            ofrmOpen.Filter = AddressOf fFilRefPolygon
            diaRes = ofrmOpen.ShowDialog
            Dim pFileItem As GeoFileItem = ofrmOpen.GeoFileItem
            If pFileItem Is Nothing Then Exit Sub
            Dim layername As String = pFileItem.FullFeatureName
            ' last-used path of ValbeLix is put back into the application settings
            If pFileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = pFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(pFileItem.FullFileName)
            End If

            ' Selecting the new item changes the reference text, which clears the grid and reloads
            ' the reference fields.
            cmbRefLay.Items.Add(layername)
            Dim lastind As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = lastind
            fOKToProceed()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function fFilRefPolygon(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return ((item.GeoItem.GeoType = GeoType.Polygon))
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The grid is cleared because its rows name fields of the previous reference layer.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRefLay.TextChanged
        pFlexGrid.Rows.Clear()
        fFillReferenceFieldsCombo()
        fOKToProceed()
    End Sub

    ''' <summary>
    ''' Reloads the field dropdown from the reference layer. The list is cleared first, so an empty
    ''' reference name or a Nothing field list leaves it empty.
    ''' </summary>
    Private Sub fFillReferenceFieldsCombo()
        'Refill the dropdown listbox with fields
        cmbDisFields.Items.Clear()
        Dim currInputLay As String = cmbRefLay.Text
        If currInputLay.Length = 0 Then Exit Sub
        Dim strInNeeds As List(Of String)
        strInNeeds = App.FieldService.GetFieldNamesList(currInputLay, msHASIDSTRING, False)
        If strInNeeds Is Nothing Then Exit Sub
        Dim objAdded As Integer
        For Each strCurAdd As String In strInNeeds
            objAdded = cmbDisFields.Items.Add(strCurAdd)
        Next

    End Sub

    ''' <summary>
    ''' A negative index (no selection) is ignored.
    ''' </summary>
    Private Sub cmbDisFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        Dim currInputLay As String = cmbRefLay.Text

        If currInputLay.Length = 0 Then
            Exit Sub
        Else
            'the view on disply
            Dim strDispVA As String = Me.cmbDisFields.Text
            'the index of row which will be added by the displayed field has been selected
            Dim intNew As Integer = Me.pFlexGrid.Rows.Count
            'get field type of the selected display field needed for adding default conditional options
            Dim strFieldType As String = App.FieldService.GetFieldTypeName(currInputLay, strDispVA, 0, 0)

            ' Geometry fields get no row. Other fields get a row whose second column defaults by
            ' type: number gives gcsValueEqual, text gives gcsNullNot, any other type gives
            ' gcsValueEqual.
            If strFieldType <> msGEOFIELDSTRING Then
                'a new row will be added by the displayed field
                Dim objAdded As Integer = pFlexGrid.Rows.Add()
                'write the displayed field to the first column of flexgrid
                pFlexGrid.Item(0, intNew).Value = strDispVA
                'write default conditional option into the second column based on the field type
                If strFieldType = msNUMBERFIELDSTRING Then
                    pFlexGrid.Item(1, intNew).Value = gcsValueEqual
                ElseIf strFieldType = msTEXTFIELDSTRING Then
                    pFlexGrid.Item(1, intNew).Value = gcsNullNot
                Else
                    pFlexGrid.Item(1, intNew).Value = gcsValueEqual
                End If
            End If
            ' The field box is cleared after each pick. Picking the same field again adds another
            ' row; Finish keeps only the first.
            Me.cmbDisFields.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Opens the option popup over a clicked cell in the second column. Any exception, for example
    ''' from a cell with no value, ends the handler silently through the empty Catch.
    ''' </summary>
    Private Sub pFlexGridAttribut_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        'remember the position of active cell choosen by user
        Dim strFldTyp As String
        Try
            ' Header clicks (row -1) are ignored and do not move the remembered cell.
            If e.RowIndex = -1 Then Exit Sub
            mLastColInd = e.ColumnIndex
            mLastRowInd = e.RowIndex
            Dim strFileInfo As String = Me.pFlexGrid.Item(mLastColInd, mLastRowInd).Value.ToString
            Me.lstOptions.Visible = False
            Me.lstFields.Visible = False

            If Me.mLastRowInd > -1 Then
                Me.lstOptions.Visible = False
                If Me.mLastColInd = 1 Then
                    Dim xy As Rectangle = Me.pFlexGrid.GetCellDisplayRectangle(mLastColInd, mLastRowInd, True)
                    Dim curDisVA As String = Me.pFlexGrid.Item(0, mLastRowInd).Value.ToString

                    ' The field type is looked up on the reference layer using the name in column
                    ' 0 of the clicked row.
                    strFldTyp = App.FieldService.GetFieldTypeName(cmbRefLay.Text, curDisVA, 0, 0)
                    Dim intX As Integer = Me.pFlexGrid.Left + xy.Left
                    Dim intY As Integer = Me.pFlexGrid.Top + xy.Top
                    Dim intW As Integer = Me.pFlexGrid.Item(mLastColInd, mLastRowInd).Size.Width
                    ' Text fields get three options and numeric fields one; for any other type the
                    ' list keeps its previous DataSource.
                    Dim numOption() As String = {gcsValueEqual}
                    Dim geoOption() As String = {gcsNullNot, gcsNullEqual, gcsValueEqual}
                    Dim intH As Integer
                    If strFldTyp = msTEXTFIELDSTRING Then
                        Me.lstOptions.DataSource = geoOption
                    ElseIf strFldTyp = msNUMBERFIELDSTRING Then
                        Me.lstOptions.DataSource = numOption
                    End If
                    'maximum 6 rows 
                    If Me.lstOptions.Items.Count > 5 Then
                        intH = 80
                    Else
                        intH = Me.lstOptions.Items.Count * 15
                    End If
                    ' The cell rectangle is relative to the grid, so the grid's position is added
                    ' to place the popup over the cell.
                    Me.lstOptions.Location = New System.Drawing.Point(intX, intY)
                    Me.lstOptions.Width = intW
                    Me.lstOptions.Height = CInt(intH * App.ProductConstants.DefaultScale)

                    ' The popup opens with the cell's current value preselected.
                    Me.lstOptions.SelectedItem = strFileInfo
                    Me.lstOptions.Visible = True

                End If
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Writes the chosen option into the cell remembered by CellClick, hides the popup and re-runs
    ''' validation.
    ''' </summary>
    Private Sub lstOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOptions.Click
        'write the updated value to flexgrid
        Me.pFlexGrid.Item(mLastColInd, mLastRowInd).Value = Me.lstOptions.Text
        Me.lstOptions.Visible = False
        fOKToProceed()
    End Sub

    ''' <summary>
    ''' Writes the chosen field into the cell remembered by CellClick, hides the list and re-runs
    ''' validation.
    ''' </summary>
    Private Sub lstFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFields.Click
        'write the updated field to flexgrid
        Me.pFlexGrid.Item(mLastColInd, mLastRowInd).Value = Me.lstFields.Text
        Me.lstFields.Visible = False
        fOKToProceed()
    End Sub
End Class
