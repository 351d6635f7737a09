' Collects a polyline input layer, an output path, an ordered list of fields and a per-field
' operator grid, then passes them as delimited strings to CleanPseudoNodes and reports the outcome
' in the shared result dialog. Choosing a layer fills cmbDisFields and pFlexGrid with that layer's
' fields and default operators, and picking an entry in cmbDisFields appends it to lst2. Clicking
' a grid cell pops up lstOptions or lstFields over that cell, and pCol and pRow remember which
' cell a later list click writes to. PolyForm re-runs the checks after each change and is the only
' code that enables cmdFinish.
Imports System.IO
Imports System.Windows.Forms
Imports GeoCore
Imports App
Imports AlneRix
Public Class CleanPseudoWizard
    ''' <summary>
    ''' Workspace directory path joined with a looked-up suffix; the constructor wraps it between
    ''' two more looked-up strings to form the help browser address.
    ''' </summary>
    Private myHelpFile As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; the constructor adds only Polyline, so the
    ''' preloaded combo holds whatever that call returns for polylines.
    ''' </summary>
    Private myGeoType As List(Of GeoType)
    Dim LsdsMethod As Boolean = False
    ''' <summary>
    ''' Cell last clicked in pFlexGrid, always a data row; lstOptions_Click and lstFields_Click
    ''' write their choice back here, so a grid click must come before either list is shown.
    ''' </summary>
    Private pCol As Integer
    Private pRow As Integer

    Public Sub New()
        InitializeComponent()
        Dim DocStr As String = StringTable.Lookup(26263) + myHelpFile + StringTable.Lookup(103481)
        helpBrowser.Navigate(DocStr)
        ' myGeoType has to be filled before LoadInpLayers runs, because that method reads it.
        myGeoType = New List(Of GeoType)
        myGeoType.Add(GeoType.Polyline)
        labMessage.Text = ""
        LoadInpLayers()
    End Sub
   
    '===========================================================================================
    'cmdInputLayer_Click - user opens a dialog to choose input dissolve polygon layer.
    '===========================================================================================
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' Its filter accepts only polyline items, matching the layers loaded at startup.
            Dim frmOpen As New GeoCore.Tools.ValbeLix
            Dim ocxStr As String

            Dim sPath As String = AppGlobals.Settings.inputDialogPath

            frmOpen.SetPath(sPath)

            frmOpen.Filter = AddressOf FilterCovFolders
            frmOpen.ShowDialog()

            Dim CovItem As GeoFileItem = frmOpen.GeoFileItem
            ' A dismissed dialog gives Nothing and leaves the layer combo unchanged.
            If CovItem Is Nothing Then
                Exit Sub
            End If

            ocxStr = CovItem.FullFeatureName

            ' Remembers where the next open dialog starts: a shapefile stores its full file name,
            ' any other type stores its containing directory.
            If CovItem.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = CovItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(CovItem.FullFileName)
            End If

            ' The name is appended even if it is already listed; when selecting it changes the
            ' combo text, cmbLay_TextChanged reloads the grid and runs PolyForm.
            cmbLay.Items.Add(ocxStr)
            Dim nIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = nIndex
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Open-dialog filter: accepts only items whose geometry type is Polyline.
    ''' </summary>
    Private Function FilterCovFolders(ByVal eItem As GeoCore.Tools.FileItem) As Boolean

        Return eItem.GeoItem.GeoType = GeoType.Polyline

    End Function

    ''' <summary>
    ''' Save-dialog filter: accepts shapefile or file geodatabase items. Because it uses Or rather
    ''' than OrElse, both comparisons are always evaluated.
    ''' </summary>
    Private Function FilterAllCoverages(ByVal eItem As GeoCore.Tools.FileItem) As Boolean

        Return eItem.GeoItem.FileType = GeoFileType.Shapefile Or
            eItem.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    '===========================================================================================
    'cmdResult_Click - choose output for dissolve result.
    '===========================================================================================
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try

            ' get input layer name first
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim outStr As String

            Dim frmOpen As New GeoCore.Tools.ValbeLix

            Dim sPath As String = AppGlobals.Settings.outputDialogPath

            frmOpen.SetPath(sPath)

            frmOpen.Filter = AddressOf FilterAllCoverages

            ' Save returns Nothing when no output is chosen, and outStr then ends up empty.
            Dim GeoItem As GeoCore.GeoFileItem = frmOpen.Save
            If GeoItem IsNot Nothing Then
                If GeoItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output adds the separator and layer name to the file name; other
                    ' types use the file name as is.
                    outStr = GeoItem.FullFileName & StringTable.Lookup(5310) & GeoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = GeoItem.FullFileName
                Else
                    outStr = GeoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(GeoItem.FullFileName)
                End If

                ' Only a path that passes the validator is checked with IsLayerFileValid. A path
                ' that fails the validator is passed on unchanged.
                If PathValidator.IsValidPath(outStr, StringTable.Lookup(1586)) Then
                    Dim bOK As Boolean = LayerService.IsLayerFileValid(outStr)
                    If bOK = False Then
                        MsgBox(StringTable.Lookup(45431) + outStr)
                        outStr = String.Empty
                    End If
                End If
            Else
                outStr = String.Empty
            End If

            ' Even an empty outStr goes through BuildResultPath. If this changes txtResult,
            ' txtResult_TextChanged runs PolyForm, and PolyForm is then called once more directly.
            Dim uStr As String = LayerService.BuildResultPath(outStr)
            txtResult.Text = uStr
            PolyForm()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output means the next PolyForm run reports a missing output and
            ' disables Finish.
            txtResult.Text = String.Empty
        End Try

    End Sub

    '===========================================================================================
    'cmdFinish_Click - run the clean pseudo nodes operation.
    '===========================================================================================
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim gc As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        ' get the outputs

        Dim LayerName As String = Me.cmbLay.Text

        Dim gdbName As String = Me.txtResult.Text
        Dim errmsg As String = ""
        ' CheckLayerSelection fills errmsg when it fails. The message appears in the shared result
        ' dialog at this form's position, and the wizard then closes without running the
        ' operation.
        If Not InputValidator.CheckLayerSelection(LayerName, errmsg, "") Then
            AppContext.MainForms.ResultDialog.labRes.Text = errmsg
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            ' Giving the result dialog the wizard's owner keeps it tied to the same parent window
            ' once the wizard is gone.
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim dr As DialogResult = AppContext.MainForms.ResultDialog.ShowDialog

            ' close the window
            Me.Close()
            Me.Dispose()
            ' Without this exit, the disposed form's controls would still be read below.
            Exit Sub
        End If


        Dim sList As New List(Of String)
        ' Each lst2 entry is written in list order with a trailing ";". For example, entries NAME
        ' and CODE give "NAME;CODE;", so reordering with cmd3 and cmd4 changes the order passed
        ' on.
        Dim JFields As String = String.Empty
        For j As Integer = 0 To lst2.Items.Count - 1
            sList.Add(lst2.Items(j).ToString)
            JFields += lst2.Items(j).ToString + ";"
        Next

        ' DoubleFields gets one entry per grid row whose operator cell is not empty. A plain row
        ' is written as field, separator, operator, ";". A paired row is written as field,
        ' separator, operator, separator, partner, ";".
        Dim OutStatChoices As New Dictionary(Of String, String)
        Dim ChoiceKeys As New Dictionary(Of String, String)
        Dim DoubleFields As String = ""
        Dim outFields As String
        Dim FieldOne As String
        Dim FieldTwo As String
        For r As Integer = 0 To pFlexGrid.RowCount - 1
            FieldOne = pFlexGrid.Rows(r).Cells(0).Value.ToString
            outFields = pFlexGrid.Rows(r).Cells(1).Value.ToString
            ' Rows with an empty operator cell add nothing to either string.
            If Len(outFields) = 0 Then
                Continue For
            Else
                ' The third column holds the partner field; hiding it does not remove it, so
                ' ColumnCount stays 3.
                If pFlexGrid.ColumnCount = 3 Then
                    FieldTwo = pFlexGrid.Rows(r).Cells(2).Value.ToString
                    If Len(FieldTwo) = 0 Then
                        OutStatChoices.Add(FieldOne, outFields)
                        DoubleFields += FieldOne + StringTable.Lookup(7802) + outFields + ";"
                    Else
                        ' ChoiceKeys records every partner already written. Tracing rows A (op P,
                        ' partner B) and B (op P, partner A): A writes "A·P·B;" and records B,
                        ' then B is skipped, so a mutual pair is written only once, under the
                        ' earlier row.
                        If ChoiceKeys.ContainsKey(FieldOne) Then Continue For
                        OutStatChoices.Add(FieldOne, outFields + "+" + FieldTwo)
                        DoubleFields += FieldOne + StringTable.Lookup(7802) + outFields + StringTable.Lookup(7802) + FieldTwo + ";"
                        If Not ChoiceKeys.ContainsKey(FieldTwo) Then
                            ChoiceKeys.Add(FieldTwo, StringTable.Lookup(52713))
                        End If
                    End If

                Else
                    OutStatChoices.Add(FieldOne, outFields)
                    DoubleFields += FieldOne + StringTable.Lookup(7802) + outFields + ";"
                End If
            End If
        Next

        Dim pRes As Integer
        ' The layer name, the output text, JFields and DoubleFields are passed on. A return of 0
        ' saves the result path and shows the success text; any other value clears ResultPath and
        ' shows the failure text.
        pRes = gc.CleanPseudoNodes(LayerName, gdbName, JFields, DoubleFields)
        If pRes = 0 Then
            ResultStore.SaveResultPath(gdbName)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)

        Else
            ResultStore.ResultPath = String.Empty
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)

        End If

        ' The result dialog opens modally at the wizard's position, and the wizard is closed and
        ' disposed whatever the outcome.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim reply As DialogResult = AppContext.MainForms.ResultDialog.ShowDialog

        ' close the window
        Me.Close()
        Me.Dispose()


    End Sub

    '===========================================================================================
    'cmdClose_Click - close the dialog window.
    '===========================================================================================
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    '===========================================================================================
    'cmbLay_SelectedIndexChanged
    '===========================================================================================
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    '===========================================================================================
    'cmbLay_TextChanged
    '===========================================================================================
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' The grid is reloaded before PolyForm runs, so validation sees the new layer's fields.
        LoadInGridFields()
        PolyForm()
    End Sub

    '===========================================================================================
    'txtResult_TextChanged
    '===========================================================================================
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        PolyForm()
    End Sub

    Private Sub pFlexGrid_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try
            ' Header clicks have RowIndex -1 and are ignored, so pCol and pRow only ever hold a
            ' data cell.
            If e.RowIndex = -1 Then
                Exit Sub
            End If

            pCol = e.ColumnIndex
            pRow = e.RowIndex
            Dim sCurrent As String
            
            ' A cell with no value reads as an empty string.
            sCurrent = Convert.ToString(pFlexGrid.Item(pCol, pRow).Value)

            ' Both popups are hidden first, so at most one is showing after the click.
            lstOptions.Visible = False
            lstFields.Visible = False

            If pRow > -1 Then
                lstOptions.Visible = False

                If pCol = 1 Then
                    ' operator.  
                    Dim pRec As Rectangle = pFlexGrid.GetCellDisplayRectangle(pCol, pRow, True)

                    Dim FieldName As String = pFlexGrid.Item(0, pRow).Value.ToString

                    Dim fieldLength As Integer = 0
                    Dim fieldPrecision As Integer = 0
                    ' GetFieldTypeName returns the type name and fills length and precision by
                    ' reference; only the name is used here.
                    Dim ft As String = FieldService.GetFieldTypeName(cmbLay.Text, FieldName, fieldLength, fieldPrecision)

                    Dim pL As Integer = pFlexGrid.Left + pRec.Left
                    Dim pT As Integer = pFlexGrid.Top + pRec.Top
                    Dim pW As Integer = pFlexGrid.Item(pCol, pRow).Size.Width
                    ' The field type chooses between the three-item outArray and the six-item
                    ' coverOpts. A type that matches neither comparison leaves the previous
                    ' DataSource in place.
                    Dim outArray() As String = New String(2) {StringTable.Lookup(52241), StringTable.Lookup(52252), StringTable.Lookup(103462)}
                    Dim coverOpts() As String = New String(5) {StringTable.Lookup(52234), StringTable.Lookup(53673), StringTable.Lookup(53688), StringTable.Lookup(103462), StringTable.Lookup(52742), "Add to grid"}
                    If ft = StringTable.Lookup(8183) Then
                        'numeric field
                        lstOptions.DataSource = coverOpts
                    ElseIf ft = StringTable.Lookup(8170) Then
                        'if ugly text field
                        lstOptions.DataSource = outArray
                    End If

                    Dim pH As Integer
                    ' Height is 15 per item for up to five items (three items give 45) and 80 for
                    ' longer lists such as coverOpts, then it is multiplied by DefaultScale.
                    If lstOptions.Items.Count > 5 Then
                        pH = 80
                    Else
                        pH = lstOptions.Items.Count * 15
                    End If

                    ' The cell rectangle is relative to the grid, so adding the grid's Left and
                    ' Top places the list over the clicked cell at the same width.
                    lstOptions.Location = New Point(pL, pT)
                    lstOptions.Width = pW
                    lstOptions.Height = CInt(pH * ProductConstants.DefaultScale)
                    ' Preselects the cell's current value; an empty cell has nothing to match.
                    lstOptions.SelectedItem = sCurrent
                    lstOptions.Visible = True

                ElseIf pCol = 2 Then
                    Dim pRec As Rectangle = pFlexGrid.GetCellDisplayRectangle(pCol, pRow, True)
                    Dim FeldName As String = pFlexGrid.Item(0, pRow).Value.ToString
                    Dim OpName As String = pFlexGrid.Item(1, pRow).Value.ToString
                    ' The partner list is offered only when the row uses one of the two pairing
                    ' operators. For any other operator, a click in column 2 shows nothing.
                    If OpName = StringTable.Lookup(52742) Or OpName = "Add to grid" Then
                        lstFields.Items.Clear()
                        ' Candidates are every other row whose field type equals the type tested
                        ' at 318; the clicked row itself is skipped.
                        For k As Integer = 0 To pFlexGrid.Rows.Count - 1
                            Dim rName As String = pFlexGrid.Item(0, k).Value.ToString
                            If k = pRow Then
                                'do not add the current row field to the field choices
                            Else
                                Dim fieldLength As Integer = 0
                                Dim fieldPrecision As Integer = 0
                                Dim ft As String = FieldService.GetFieldTypeName(cmbLay.Text, rName, fieldLength, fieldPrecision)
                                If ft = StringTable.Lookup(8183) Then
                                    lstFields.Items.Add(rName)
                                End If
                            End If
                        Next
                        Dim pL As Integer = pFlexGrid.Left + pRec.Left
                        Dim pT As Integer = pFlexGrid.Top + pRec.Top
                        Dim pW As Integer = pFlexGrid.Item(pCol, pRow).Size.Width
                        Dim pH As Integer = 80
                        lstFields.Location = New Point(pL, pT)
                        lstFields.Width = pW
                        lstFields.Height = CInt(pH * ProductConstants.DefaultScale)
                        lstFields.SelectedItem = sCurrent


                        lstFields.Visible = True
                    End If


                End If

            End If
        Catch
        End Try

    End Sub

    Private Sub lstOptions_Click(sender As Object, e As System.EventArgs) Handles lstOptions.Click
        ' The chosen option goes into the remembered cell, which is in column 1 because lstOptions
        ' opens only from that column.
        pFlexGrid.Item(pCol, pRow).Value = lstOptions.Text
        lstOptions.Visible = False

        Dim r As Integer
        Dim hasF As Boolean = False
        ' Every row not using a pairing operator has its partner cell cleared. Column 2 stays
        ' visible only while at least one row uses a pairing operator, so switching the last
        ' paired row to another operator hides it.
        For r = 0 To pFlexGrid.Rows.Count - 1
            Dim sourceField2 As String = pFlexGrid.Item(1, r).Value.ToString
            If sourceField2 = StringTable.Lookup(52742) Or sourceField2 = "Add to grid" Then
                hasF = True
            Else
                pFlexGrid.Item(2, r).Value = String.Empty
            End If
        Next

        If hasF = True Then
            pFlexGrid.Columns(2).Visible = True
        Else
            pFlexGrid.Columns(2).Visible = False
        End If


        PolyForm()
    End Sub

    Private Sub lstFields_Click(sender As Object, e As System.EventArgs) Handles lstFields.Click
        ' The chosen field becomes the partner of the remembered row.
        pFlexGrid.Item(pCol, pRow).Value = lstFields.Text
        lstFields.Visible = False
        Dim r As Integer
        ' The link is then made mutual: the row named by the chosen partner gets the same operator
        ' and points back. For example, row A with op P choosing B sets row B to op P with partner
        ' A, which PolyForm's check at 448 requires.
        Dim sOpt As String = pFlexGrid.Item(1, pRow).Value.ToString
        Dim sfield As String = pFlexGrid.Item(0, pRow).Value.ToString
        Dim sPaired As String = pFlexGrid.Item(2, pRow).Value.ToString

        For r = 0 To pFlexGrid.Rows.Count - 1
            Dim fname As String = pFlexGrid.Item(0, r).Value.ToString
            If fname = sPaired Then
                pFlexGrid.Item(1, r).Value = sOpt
                pFlexGrid.Item(2, r).Value = sfield

            End If
        Next
        PolyForm()
    End Sub

    '===========================================================================================
    'PolyForm
    '===========================================================================================
    Private Sub PolyForm()
        ' Checks run in order: layer text present, layer path valid, output present, then the
        ' pairing of each grid row. The first failure writes labMessage, disables Finish and
        ' returns.
        Dim layName As String = cmbLay.Text

        If Trim(layName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If PathValidator.IsValidPath(layName, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outName As String = txtResult.Text
        If Trim(outName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim dissolveField As String = String.Empty
        Dim fieldOps As String = String.Empty
        Dim pairField As String = String.Empty
        Dim r As Integer
        Dim c As Integer
        Try
            For r = 0 To pFlexGrid.Rows.Count - 1
                ' go through each field.
                If pFlexGrid.Item(0, r).Value IsNot Nothing Then
                    dissolveField = pFlexGrid.Item(0, r).Value.ToString
                End If

                If pFlexGrid.Item(1, r).Value IsNot Nothing Then
                    fieldOps = pFlexGrid.Item(1, r).Value.ToString
                End If

                If pFlexGrid.Item(2, r).Value IsNot Nothing Then
                    pairField = pFlexGrid.Item(2, r).Value.ToString
                End If

                ' A pairing operator needs a non-empty partner cell.
                If fieldOps = StringTable.Lookup(52742) Or fieldOps = "Add to grid" Then
                    ' needs to be paired with a PairedField...
                    If Trim(pairField).Length = 0 Then
                        labMessage.Text = StringTable.Lookup(52819) + dissolveField
                        cmdFinish.Enabled = False
                        Exit Sub
                    Else
                        ' The partner row must also use the same operator and name this row back.
                        ' A(P,B) with B(P,A) passes; A(P,B) with B(P,C) fails, and the message
                        ' names A.
                        For c = 0 To pFlexGrid.Rows.Count - 1
                            If c <> r Then
                                Dim colName As String = pFlexGrid.Item(0, c).Value.ToString
                                If colName = pairField Then
                                    'And it must be linked to the correct field.
                                    Dim colop As String = Convert.ToString(pFlexGrid.Item(1, c).Value)
                                    Dim colpair As String = Convert.ToString(pFlexGrid.Item(2, c).Value)
                                    If colop <> fieldOps Or colpair <> dissolveField Then
                                        labMessage.Text = StringTable.Lookup(52819) + dissolveField
                                        cmdFinish.Enabled = False
                                        Exit Sub
                                    End If

                                End If
                            End If
                        Next
                    End If
                Else
                    ' Rows using any other operator lose their partner value every time validation
                    ' runs.
                    pFlexGrid.Item(2, r).Value = String.Empty

                End If
            Next


        Catch ex As Exception
            ' Any error while reading the grid is shown in labMessage and keeps Finish disabled.
            labMessage.Text = ex.Message
            cmdFinish.Enabled = False
            Exit Sub
        End Try
        labMessage.Text = ""

        ' Finish is enabled only after every check has passed.
        cmdFinish.Enabled = True
    End Sub

    Private Sub txtTol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub inTol_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        PolyForm()
    End Sub

    Private Sub lst2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lst2.SelectedIndexChanged
        ' The remove, up and down buttons are enabled only when lst2 has items and at least one is
        ' selected.
        If lst2.Items.Count > 0 Then
            If lst2.SelectedItems.Count > 0 Then
                cmd1.Enabled = True
                cmd3.Enabled = True
                cmd4.Enabled = True
            Else
                cmd1.Enabled = False
                cmd3.Enabled = False
                cmd4.Enabled = False
            End If
        Else
            cmd1.Enabled = False
            cmd3.Enabled = False
            cmd4.Enabled = False
        End If
    End Sub


    '===========================================================================================
    'cmdRemove_Click - remove the selected fields from the list
    '===========================================================================================
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        ' Walking from the end means a removal never shifts an index still to be visited. With
        ' items 0 to 3 and items 1 and 2 selected, 2 is removed first, then 1.
        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) = True Then
                lst2.Items.RemoveAt(i)
            End If
        Next

        PolyForm()
    End Sub

    Private Sub cmd3_Click(sender As System.Object, e As System.EventArgs) Handles cmd3.Click
        ' Moves the selected entry up one place; index 2 becomes 1 and stays selected. The top
        ' entry, or no selection (-1), leaves the list as it is.
        If lst2.SelectedIndex > 0 Then

            Dim a As String = lst2.SelectedItem.ToString
            Dim nIndex As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(nIndex)
            lst2.Items.Insert(nIndex - 1, a)
            lst2.SelectedIndex = nIndex - 1
        End If
    End Sub

    Private Sub cmd4_Click(sender As System.Object, e As System.EventArgs) Handles cmd4.Click
        ' Moves the selected entry down one place; the last entry does not move.
        If lst2.SelectedIndex < (lst2.Items.Count - 1) Then
            Dim a As String = lst2.SelectedItem.ToString
            Dim nIndex As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(nIndex)
            lst2.Items.Insert(nIndex + 1, a)
            lst2.SelectedIndex = nIndex + 1
        End If
    End Sub

    ''' <summary>
    ''' A missing or empty layer list leaves cmbLay empty; errors are shown in a message box.
    ''' </summary>
    Private Sub LoadInpLayers()
        Dim layer_list As New Collection
        Try
            ' The layers come back in a VB Collection, which is 1-based, so the loop runs from 1
            ' to Count.
            layer_list = LayerService.LoadLayers(myGeoType)
            If layer_list Is Nothing Then Exit Sub
            Dim j As Integer

            If layer_list.Count <= 0 Then
                Exit Sub
            Else
                ' The single Case Else branch means every non-empty collection is added in full.
                Select Case layer_list.Count
                    Case Else

                        For j = 1 To layer_list.Count
                            cmbLay.Items.Add(layer_list(j))

                        Next
                End Select
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    '===========================================================================================
    Private Sub LoadInGridFields()

        Dim layName As String = cmbLay.Text
        ' An empty layer name or a Nothing field list leaves the field combo and the grid as they
        ' were.
        If layName.Length = 0 Then Exit Sub

        Dim vList As List(Of String) = FieldService.GetFieldNamesList(layName, StringTable.Lookup(8196), False)
        If vList Is Nothing Then
            Exit Sub
        End If
        ' Grid row r matches combo entry r, because RowCount is set to the combo's count and rows
        ' are filled by index.
        cmbDisFields.Items.Clear()
        For Each ks As String In vList
            cmbDisFields.Items.Add(ks)
        Next

        Dim rHite As Double
        With pFlexGrid


            ' rows need to be added if not already there
            .RowCount = cmbDisFields.Items.Count

            ' rows need to be sized here
            If .RowCount > 0 Then rHite = .Rows(0).Height

            Dim r As Integer
            For r = 0 To .RowCount - 1
                Dim fName As String = cmbDisFields.Items(r).ToString
                .Rows(r).Cells(0).Value = fName
                Dim fieldLength As Integer = 0
                Dim fieldPrecision As Integer = 0
                Dim hField As String = FieldService.GetFieldTypeName(cmbLay.Text, fName, fieldLength, fieldPrecision)
                ' Default operators: the type name from lookup 8183 gets entry 52234, which is the
                ' first coverOpts item; every other type gets 52241, the first outArray item. Old
                ' partner values are not cleared here, but PolyForm clears them for rows with
                ' non-pairing operators.
                If hField = StringTable.Lookup(8170) Then

                    .Rows(r).Cells(1).Value = StringTable.Lookup(52241)
                ElseIf hField = StringTable.Lookup(8183) Then

                    .Rows(r).Cells(1).Value = StringTable.Lookup(52234)
                Else
                    .Rows(r).Cells(1).Value = StringTable.Lookup(52241)

                End If
                rHite += .Rows(r).Height
            Next
        End With
    End Sub

    Private Sub CenterFields_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tName As TextBox = CType(sender, TextBox)
        Dim tkey As Char = e.KeyChar

        ' FilterKeyChar's result becomes Handled, and a Handled value of True stops the character
        ' from reaching the text box.
        e.Handled = NativeMethods.FilterKeyChar(tName, tkey, False)

    End Sub

    Private Sub CoverFields_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        PolyForm()

    End Sub


    Private Sub fieldAdd(sender As System.Object, e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' Skips events where nothing is selected, such as after the combo is cleared at 628, so
        ' only a real pick appends to lst2.
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        lst2.Items.Add(cmbDisFields.Text)
        cmbDisFields.Text = ""
    End Sub
End Class
