' Runs a wizard that splits polyline features. The user picks an input polyline layer and an
' output layer, chooses a split criterion with a tolerance, and sets a rule for each numeric
' field. The layer combo's text drives LoadFieldNames, which rebuilds the field grid. Clicking a
' grid cell opens lstOptions or lstFields over that cell, and picking an item writes it back to
' the cell stored in lActiveColumn and lActiveRow. Nearly every change ends in CheckOkButton,
' which alone enables cmdFinish. cmdFinish_Click turns the grid into a "name=rule;" string, passes
' it with the other settings to CYVOVOOutRun.SplitPolylines, and reports the outcome in the shared
' ResultDialog before closing.
Imports AlneRix

Imports GeoCore
Imports GeoCore.Tools

Imports App

Imports vc = WelmeRio.Constants
Imports cd = WelmeRio.CommonData

''' <summary>
''' The grid pFlexGrid holds one row per numeric field: column 0 is the field name, column 1 the
''' chosen option, and column 2 the paired partner field, which is used only by the Copy options.
''' </summary>
Public Class SplitPolylineBasicWizard

#Region "Declarations"

    ''' <summary>
    ''' The workspace directory and the help file name are joined with no separator added, so the
    ''' directory path must already end with one for the URL built in New to resolve.
    ''' </summary>
    Dim helpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & vc.giVelriVanHelp 'readme file

    Dim lInputIsOpen As Boolean = False
    ''' <summary>
    ''' Together with lActiveRow, this holds the grid cell from the last pFlexGrid_CellClick;
    ''' lstOptions_Click and lstFields_Click write their chosen item back into that cell.
    ''' </summary>
    Dim lActiveColumn As Integer
    Dim lActiveRow As Integer
    ''' <summary>
    ''' This is the geometry filter handed to LayerService.LoadLayers; it must be filled before
    ''' FillLayers runs.
    ''' </summary>
    Dim lGeoTypes As List(Of GeoType)

#End Region

#Region "Form Events"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'have it point to the readme file
        Dim htmlPath As String = "file://" & helpFileName & "#hid7"
        ' The "#hid7" fragment opens the help document at that anchor rather than at its top.
        helpBrowser.Navigate(htmlPath)

        lGeoTypes = New List(Of GeoType)
        ' Only polyline layers are offered in the input combo.
        lGeoTypes.Add(GeoType.Polyline)

        labMessage.Text = ""

        'Fill combos
        Call FillLayers()

    End Sub

#End Region 'Form Events

#Region "Form Controls Events"

    ' +======================================================================
    ' Obtain a layer file to work with
    ' Treat the old Input Layer selection method as an accept (or not)
    ' of the proposed layer
    '
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        ' Accepting a layer from the browse dialog appends its feature name to the combo and
        ' selects it. Changing the selection fires cmbLay_TextChanged, which reloads the field
        ' grid and rechecks the Finish button.
        Try
            'Browse for a layer file to work with

            'New file dialog
            Dim layDialog As ValbeLix = New ValbeLix()
            Dim dialogStartPath As String = AppGlobals.Settings.inputDialogPath
            layDialog.SetPath(dialogStartPath) 'optional

            layDialog.Filter = New Predicate(Of FileItem)(AddressOf isPolyline)
            ' The dialog's return value is not used; a cancelled browse is recognised by
            ' GeoFileItem being Nothing.
            Dim dialogResult = layDialog.ShowDialog()
            Dim geoFileItem = layDialog.GeoFileItem

            If geoFileItem Is Nothing Then Exit Sub

            Dim newLayerName As String = geoFileItem.FullFeatureName

            'Save some contextual information for next time
            If geoFileItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            Dim selection = LayerComboBox.Items.Add(newLayerName)
            Dim lastIndex As Integer = LayerComboBox.Items.Count - 1
            LayerComboBox.SelectedIndex = lastIndex

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' This is the input dialog's filter: an item is listed only when its geometry type is
    ''' Polyline.
    ''' </summary>
    Private Function isPolyline(fileItem As FileItem) As Boolean
        Return fileItem.GeoItem.GeoType = GeoType.Polyline
    End Function

    ''' <summary>
    ''' This is the output dialog's filter, which accepts file-geodatabase and shapefile items.
    ''' </summary>
    Private Function IsLayFileOrFGDBFC(fileItem As FileItem) As Boolean
        Return fileItem.GeoItem.FileType = GeoFileType.FileGDB Or fileItem.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' The output is chosen only after an input layer exists. The chosen name is checked, passed
    ''' through LayerService.BuildResultPath even when empty, and shown in txtResult. Setting
    ''' txtResult also fires txtResult_TextChanged, so CheckOkButton runs twice.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            If LayerComboBox.Text = String.Empty Then
                MsgBox("Please select an input layer", MsgBoxStyle.OkOnly, "Split Polyline")
                Exit Sub
            End If

            Dim newLayerName As String = String.Empty
            Dim layChosen As Boolean
            Dim tableExists As Boolean
            'New file dialog
            Dim layDialog As ValbeLix = New ValbeLix()
            Dim dialogStartPath As String = AppGlobals.Settings.outputDialogPath
            layDialog.SetPath(dialogStartPath) 'optional

            layDialog.Filter = New Predicate(Of FileItem)(AddressOf IsLayFileOrFGDBFC)
            Dim geoFileItem As GeoFileItem

            geoFileItem = layDialog.Save()

            If Not geoFileItem Is Nothing Then
                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase result is addressed as the geodatabase path, then
                    ' AppGlobals.LayerSign, then the feature class name.
                    newLayerName = geoFileItem.FullFileName & AppGlobals.LayerSign & geoFileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    newLayerName = geoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                'Test for existence
                tableExists = PathValidator.IsValidPath(newLayerName, ".")
                ' If PathValidator accepts the name but LayerService.IsLayerFileValid rejects it,
                ' the user is told the result exists and the name is cleared, leaving no output
                ' chosen.
                If tableExists = True Then
                    layChosen = LayerService.IsLayerFileValid(newLayerName)
                    If layChosen = False Then
                        MsgBox("Result already exists: " & newLayerName)
                        newLayerName = String.Empty
                    End If
                End If
            Else 'No file selection made
                newLayerName = String.Empty
            End If

            newLayerName = LayerService.BuildResultPath(newLayerName)

            txtResult.Text = newLayerName
            'Check Ok button
            Call CheckOkButton()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output here lets txtResult_TextChanged recheck and disable Finish
            ' whenever the text was previously set.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ' +======================================================================
    ' Process execute the cutting
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click

        Dim GPOut As New CYVOVOOutRun(True, "SplitPolyline")

        Dim inputLayer As String = LayerComboBox.Text
        Dim outputLayer As String = txtResult.Text

        Dim errorMessage As String = ""
        Dim nRow As Integer
        Dim tol As Double
        ' If the input layer fails validation, the error is shown in ResultDialog and the wizard
        ' closes and disposes itself instead of returning to editing.
        If InputValidator.CheckLayerSelection(inputLayer, errorMessage, "") = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If

        'Tolerance and criteria
        Dim critStr As String = String.Empty
        ' Node splitting always sends a tolerance of 0. The other criteria parse txtTol, which
        ' CheckOkButton has already required to be a positive number. If no option is checked,
        ' critStr stays empty and tol stays 0.
        If opAll.Checked Then
            critStr = CYVOVOConst.CritNodes
            tol = 0
        ElseIf opVertices.Checked Then
            critStr = CYVOVOConst.CritVertices
            tol = CDbl(txtTol.Text)
        ElseIf opSegments.Checked Then
            critStr = CYVOVOConst.CritSegments
            tol = CDbl(txtTol.Text)
        ElseIf opEqual.Checked Then
            critStr = CYVOVOConst.CritLengthEq
            tol = CDbl(txtTol.Text)
        ElseIf opLength.Checked Then
            critStr = CYVOVOConst.CritLengthGT
            tol = CDbl(txtTol.Text)
        End If

        ' Get a list of crosref fields
        Dim rCn As String
        Dim rFn As String
        Dim pChkVal As String
        Dim Pairs As New Dictionary(Of String, String)
        Dim PairedValues As New Dictionary(Of String, String)
        Dim PairString As String = String.Empty
        Dim nRes As Integer

        ' Each row with a non-empty option adds "field=option;" to PairString, or
        ' "field=option=partner;" when the pair column holds a value. For example, row B (Copy,
        ' paired with C) adds "B=Copy=C;" and records C in PairedValues. When row C (Copy, paired
        ' with B) comes next, C is already a key, so the row is skipped and each pair is sent
        ' once.
        For nRow = 0 To pFlexGrid.RowCount - 1
            rCn = pFlexGrid.Rows(nRow).Cells(0).Value.ToString
            rFn = pFlexGrid.Rows(nRow).Cells(1).Value.ToString
            If Len(rFn) = 0 Then Continue For 'ignore empty
            ' The pair cell is read only when the grid has its third column; otherwise every row
            ' is sent as a plain option.
            If pFlexGrid.ColumnCount = 3 Then
                pChkVal = pFlexGrid.Rows(nRow).Cells(2).Value.ToString
                If Len(pChkVal) <> 0 Then
                    ' Field has a cross ref assigned
                    If PairedValues.ContainsKey(rCn) = False Then
                        Pairs.Add(rCn, rFn & ";" & pChkVal)
                        PairString &= rCn & "=" & rFn & "=" & pChkVal & ";"
                        If PairedValues.ContainsKey(pChkVal) = False Then
                            PairedValues.Add(pChkVal, "X")
                        End If
                    End If
                Else
                    Pairs.Add(rCn, rFn)
                    PairString &= rCn & "=" & rFn & ";"
                End If
            Else
                Pairs.Add(rCn, rFn)
                PairString &= rCn & "=" & rFn & ";"
            End If
        Next

        'Bundle up params
        nRes = GPOut.SplitPolylines(
                inputLayer,
                outputLayer,
                critStr,
                tol,
                PairString)

        ' A return of 0 counts as success and stores the output path in ResultStore. Any other
        ' value clears ResultStore.ResultPath.
        If nRes = 0 Then ' Success!
            ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Success!"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Failure!"
        End If

        ' The result dialog opens at the wizard's top-left corner with the same owner and is
        ' modal, so the wizard closes only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Any text change, including typing, rebuilds the grid from the named layer, which discards
    ''' earlier field choices.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles LayerComboBox.TextChanged
        Call LoadFieldNames()
        Call CheckOkButton()
    End Sub

    ''' <summary>
    ''' Header clicks (row -1) are ignored. Both overlay lists are hidden first, so at most one is
    ''' showing. Any exception is swallowed, so a click that fails simply leaves no list open.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            'Return if user clicked on column name which are non-editable
            If e.RowIndex = -1 Then Exit Sub

            lActiveColumn = e.ColumnIndex
            lActiveRow = e.RowIndex
            Dim lCurVal As String = Convert.ToString(pFlexGrid.Item(lActiveColumn, lActiveRow).Value)

            'kill option list
            lstOptions.Visible = False
            lstFields.Visible = False

            'Activate the options selections
            If lActiveRow > -1 Then

                lstOptions.Visible = False

                If lActiveColumn = 1 Then 'list options (move, copy, don't use)

                    'Define a new location for the list, anchored to that grid cell
                    Dim cellRectangle As Rectangle = pFlexGrid.GetCellDisplayRectangle(lActiveColumn, lActiveRow, True)

                    Dim fieldName As String = pFlexGrid.Item(0, lActiveRow).Value.ToString()
                    Dim lyrName As String = LayerComboBox.Text
                    Dim searchField As String = fieldName
                    Dim fieldSize As Integer = 0
                    Dim fieldScale As Integer = 0
                    ' The field's type decides which option list is offered: Integer fields get
                    ' "New value" and Real fields get the Change option. For any other type the
                    ' list keeps its previous DataSource.
                    Dim fieldType As String = FieldService.GetFieldTypeName(lyrName, searchField, fieldSize, fieldScale)

                    ' The overlay is placed at the grid's position plus the cell's offset, so it
                    ' covers the clicked cell. This assumes the list and the grid share the same
                    ' parent coordinates.
                    Dim Left As Integer = pFlexGrid.Left + cellRectangle.Left
                    Dim Top As Integer = pFlexGrid.Top + cellRectangle.Top
                    Dim Width As Integer = pFlexGrid.Item(lActiveColumn, lActiveRow).Size.Width
                    Dim Height As Integer

                    Dim dataList1() As String = {cd.NotUsed, cd.Change, cd.Copy, cd.CopyRenamed}
                    Dim dataList2() As String = {cd.NotUsed, cd.NewValue, cd.Copy, cd.CopyRenamed}

                    If fieldType = cd.IntegerFieldType Then
                        lstOptions.DataSource = dataList2
                    ElseIf fieldType = cd.DoubleFieldType Then
                        lstOptions.DataSource = dataList1
                    End If

                    'force to display
                    If lstOptions.Items.Count > 5 Then
                        Height = 80
                    Else
                        Height = lstOptions.Items.Count * 15
                    End If
                    lstOptions.Location = New Point(Left, Top)
                    lstOptions.Width = Width
                    lstOptions.Height = CInt(Height * ProductConstants.DefaultScale)
                    ' The row's current option is preselected, so the list opens on the existing
                    ' choice.
                    lstOptions.SelectedItem = lCurVal
                    lstOptions.Visible = True
                ElseIf lActiveColumn = 2 Then 'list of fields to pair with

                    'Define a new location for the list, anchored to that grid cell
                    Dim cellRectangle As Rectangle = pFlexGrid.GetCellDisplayRectangle(lActiveColumn, lActiveRow, True)

                    Dim fieldName As String = pFlexGrid.Item(0, lActiveRow).Value.ToString()
                    Dim nameOption As String = pFlexGrid.Item(1, lActiveRow).Value.ToString()

                    ' The partner list opens only for rows whose option is Copy or Copy renamed.
                    ' Other rows cannot take a partner.
                    If nameOption = cd.Copy Or nameOption = cd.CopyRenamed Then 'menu copy was selected
                        'Activate an ajacent list
                        Dim Left As Integer = pFlexGrid.Left + cellRectangle.Left
                        Dim Top As Integer = pFlexGrid.Top + cellRectangle.Top
                        Dim Width As Integer = pFlexGrid.Item(lActiveColumn, lActiveRow).Size.Width
                        Dim Height As Integer = 80

                        'fill with fields not including his row
                        Dim dCnt As Integer
                        Dim fd As String
                        lstFields.Items.Clear()
                        ' Every other row's field name is offered, which stops a field from being
                        ' paired with itself.
                        For dCnt = 0 To pFlexGrid.Rows.Count - 1
                            fd = pFlexGrid.Item(0, dCnt).Value.ToString
                            If dCnt <> lActiveRow Then lstFields.Items.Add(fd)
                        Next

                        lstFields.Location = New Point(Left, Top)
                        lstFields.Width = Width
                        lstFields.Height = CInt(Height * ProductConstants.DefaultScale)
                        lstFields.SelectedItem = lCurVal
                        lstFields.Visible = True
                    End If

                End If

            End If 'Row valid
        Catch
            'do nothing
        End Try

    End Sub

    ''' <summary>
    ''' The chosen option is written to the active cell. Every row that is not Copy or Copy renamed
    ''' then loses its partner. Column 2 stays visible only while at least one row uses a Copy
    ''' option.
    ''' </summary>
    Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOptions.Click

        pFlexGrid.Item(lActiveColumn, lActiveRow).Value = lstOptions.Text
        lstOptions.Visible = False

        Dim dCnt As Integer
        Dim nmOpt As String
        Dim showPairColumn As Boolean = False
        For dCnt = 0 To pFlexGrid.Rows.Count - 1
            nmOpt = pFlexGrid.Item(1, dCnt).Value.ToString
            If nmOpt = cd.Copy Or nmOpt = cd.CopyRenamed Then
                showPairColumn = True
            Else
                'make sure no pairing
                pFlexGrid.Item(2, dCnt).Value = String.Empty
            End If
        Next
        If showPairColumn = True Then
            pFlexGrid.Columns(2).Visible = True
        Else
            pFlexGrid.Columns(2).Visible = False
        End If

        CheckOkButton()

    End Sub

    ''' <summary>
    ''' After writing the chosen partner, the partner's row is made to mirror this one: it takes the
    ''' same option and points back. For example, pairing Start (Copy) with End sets End to Copy
    ''' paired with Start, which is the symmetry CheckOkButton requires.
    ''' </summary>
    Private Sub lstFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.Click
        pFlexGrid.Item(lActiveColumn, lActiveRow).Value = lstFields.Text
        lstFields.Visible = False

        'assign the opposite nmOpt, FieldName assignment
        Dim dCnt As Integer
        Dim nmOpt, fld, pFld As String

        nmOpt = pFlexGrid.Item(1, lActiveRow).Value.ToString
        fld = pFlexGrid.Item(0, lActiveRow).Value.ToString
        pFld = pFlexGrid.Item(2, lActiveRow).Value.ToString
        For dCnt = 0 To pFlexGrid.Rows.Count - 1
            Dim fldSel As String = pFlexGrid.Item(0, dCnt).Value.ToString
            If fldSel = pFld Then 'found the partnered field
                pFlexGrid.Item(1, dCnt).Value = nmOpt
                pFlexGrid.Item(2, dCnt).Value = fld
            End If
        Next

        CheckOkButton()

    End Sub

#End Region 'Form Control Events 

#Region "Form functions"
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckOkButton()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input present, input path valid, output present, tolerance,
    ''' then pairing. The first failure writes its message, disables Finish and stops; only a full
    ''' pass clears the message and enables Finish.
    ''' </summary>
    Private Sub CheckOkButton()
        'Check layer
        Dim layName As String = LayerComboBox.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = "Select input polyline subject"
            cmdFinish.Enabled = False
            Exit Sub
        ElseIf PathValidator.IsValidPath(layName, ".") = False Then
            labMessage.Text = "Select input polyline subject layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Check output
        Dim resultName As String = txtResult.Text
        If Trim(resultName).Length = 0 Then
            labMessage.Text = "Select an existing output layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Show units
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layName)

        'More checks
        If opAll.Checked = False Then
            If IsNumeric(Trim(txtTol.Text)) Then
                Dim tolVal As Double = Convert.ToDouble(Trim(txtTol.Text))
                If tolVal <= 0 Then
                    labMessage.Text = CYVOVOConst.InvTolerance
                    cmdFinish.Enabled = False
                    Exit Sub
                End If

            Else
                labMessage.Text = CYVOVOConst.InvTolerance
                cmdFinish.Enabled = False
                Exit Sub
            End If

        End If

        'Validate the fields
        Dim I As Integer
        Dim K As Integer
        Dim nmOpt As String = String.Empty
        Dim fld As String = String.Empty
        Dim pFld As String = String.Empty
        Dim fldSel As String = ""

        'Check combination of fields and cross-ref fields used for constructing new field names
        Try
            For I = 0 To pFlexGrid.Rows.Count - 1
                If Not (pFlexGrid.Item(0, I).Value Is Nothing) Then
                    fld = pFlexGrid.Item(0, I).Value.ToString
                End If
                If Not (pFlexGrid.Item(1, I).Value Is Nothing) Then
                    nmOpt = pFlexGrid.Item(1, I).Value.ToString
                End If
                If Not (pFlexGrid.Item(2, I).Value Is Nothing) Then
                    pFld = pFlexGrid.Item(2, I).Value.ToString
                End If

                ' Each Copy row needs a partner whose own row has the same option and names this
                ' field back. For example, B (Copy→C) with C (Copy→A) fails with the message
                ' ending in "B".
                If nmOpt = cd.Copy Or nmOpt = cd.CopyRenamed Then 'check cross ref
                    If Trim(pFld).Length = 0 Then
                        labMessage.Text = cd.FieldMustBePaired & fld
                        cmdFinish.Enabled = False
                        Exit Sub
                    Else
                        For K = 0 To pFlexGrid.Rows.Count - 1
                            If K <> I Then
                                fldSel = pFlexGrid.Item(0, K).Value.ToString
                                If fldSel = pFld Then 'found the partnered field
                                    Dim f1 As String = Convert.ToString(pFlexGrid.Item(1, K).Value)
                                    Dim f2 As String = Convert.ToString(pFlexGrid.Item(2, K).Value)
                                    If f1 <> nmOpt Or f2 <> fld Then
                                        labMessage.Text = cd.FieldMustBePaired & fld
                                        cmdFinish.Enabled = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    ' Rows not using a Copy option have their partner cleared here as well, so
                    ' stale pairs cannot reach cmdFinish_Click.
                    pFlexGrid.Item(2, I).Value = String.Empty
                End If

            Next
        Catch
            'ignore errors here when no cross ref values
        End Try

        'Showtime 
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ' +======================================================================
    ' Loadup the layers
    ' Get the current view layers
    ' and store in a dropdown
    '
    Private Sub FillLayers()

        ' LayerService.LoadLayers returns a VB Collection, which is 1-based, hence the loop runs
        ' from 1 to Count.
        Try

            Dim vLayers As New Collection
            vLayers = LayerService.LoadLayers(lGeoTypes)

            If vLayers Is Nothing Then Exit Sub

            If vLayers.Count > 0 Then
                Dim i As Integer
                For i = 1 To vLayers.Count
                    Dim selection = LayerComboBox.Items.Add(vLayers(i))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' Load selected layer with fieldnames
    Private Sub LoadFieldNames()

        Dim layerFieldNames As List(Of String)
        Dim fieldType As String
        Dim rowCnt As Integer
        Dim numberCntC As Integer
        Dim numberCntD As Integer

        Dim layName As String = LayerComboBox.Text
        ' An empty layer name returns before the grid is cleared, so the previous layer's rows
        ' remain.
        If layName.Length = 0 Then Exit Sub 'null entry

        'clear existing
        pFlexGrid.Rows.Clear()

        'Get the fields
        layerFieldNames = FieldService.GetFieldNamesList(layName, vbNullString, False)
        If layerFieldNames Is Nothing Then Exit Sub

        numberCntC = 0
        numberCntD = 0
        ' Each field whose type is not String gets a row. Real fields start as "Not used" and
        ' Integer fields start as "New value", so a freshly loaded grid has no Copy rows and needs
        ' no pairing.
        For Each fieldName As String In layerFieldNames

            'We can only split on number fields types
            fieldType = FieldService.GetFieldTypeName(layName, fieldName, numberCntD, numberCntC)
            If fieldType <> cd.OtherFieldType Then
                rowCnt = pFlexGrid.Rows.Add()
                pFlexGrid.Item(0, rowCnt).Value = fieldName
                If fieldType = cd.DoubleFieldType Then
                    pFlexGrid.Item(1, rowCnt).Value = cd.NotUsed
                ElseIf fieldType = cd.IntegerFieldType Then
                    pFlexGrid.Item(1, rowCnt).Value = cd.NewValue
                Else
                    pFlexGrid.Item(1, rowCnt).Value = cd.NotUsed
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' FilterKeyChar decides per keystroke; a Handled result of True stops the character from
    ''' reaching the box.
    ''' </summary>
    Private Sub txtTol_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTol.KeyPress
        If opVertices.Checked Or opSegments.Checked Then
            e.Handled = NativeMethods.FilterKeyChar(DirectCast(sender, TextBox), e.KeyChar, False)
        Else
            e.Handled = NativeMethods.FilterKeyChar(DirectCast(sender, TextBox), e.KeyChar, False)
        End If
    End Sub

    Private Sub txtTol_TextChanged(sender As Object, e As EventArgs) Handles txtTol.TextChanged
        CheckOkButton()
    End Sub

    ''' <summary>
    ''' One handler serves all five criterion buttons. It relabels the tolerance, resets it to "0",
    ''' and shows the units label only for the two length criteria; node splitting hides the
    ''' tolerance entirely.
    ''' </summary>
    Private Sub Option_CheckedChanged(sender As Object, e As EventArgs) Handles opAll.CheckedChanged, opEqual.CheckedChanged, opSegments.CheckedChanged, opVertices.CheckedChanged, opLength.CheckedChanged

        If opAll.Checked Then
            ToleranceLabel.Visible = False
            txtTol.Visible = False
            txtTol.Text = "0"
            lblUnits.Visible = False
        Else
            If opVertices.Checked Then
                ToleranceLabel.Text = "Maximum number of vertices"
                txtTol.Text = "0"
                ToleranceLabel.Visible = True
                txtTol.Visible = True
                lblUnits.Visible = False
            ElseIf opSegments.Checked Then
                ToleranceLabel.Text = "Maximum number segments"
                txtTol.Text = "0"
                ToleranceLabel.Visible = True
                txtTol.Visible = True
                lblUnits.Visible = False
            ElseIf opEqual.Checked Then
                ToleranceLabel.Text = "Length or increment length"
                txtTol.Text = "0"
                ToleranceLabel.Visible = True
                txtTol.Visible = True
                lblUnits.Visible = True
            ElseIf opLength.Checked Then
                ToleranceLabel.Text = "Minimum length"
                txtTol.Text = "0"
                ToleranceLabel.Visible = True
                txtTol.Visible = True
                lblUnits.Visible = True
            End If
        End If

        CheckOkButton()

    End Sub

#End Region 'Form Functions

End Class

''' <summary>
''' SplitPolylineBasicWizard's help file (the program's readme, as BufferWizard names it).
''' </summary>
Friend Module Constants
    ''' <summary>
    ''' This name is appended to the workspace directory to form the help path opened in the
    ''' wizard's constructor.
    ''' </summary>
    Friend Const giVelriVanHelp As String = "VelriVan.xml"
End Module

''' <summary>
''' SplitPolylineBasicWizard's field options and field kinds. The option is sent as the field's
''' rule: Change ("<=") shares the value among the pieces by their share of the length; Copy and
''' CopyRenamed name a partner field after "=", the two being a from-to range interpolated along
''' the pieces; the other options copy the value to every piece. Field kinds are OGR type names
''' as FieldService.GetFieldTypeName gives them (String fields get no row).
''' </summary>
Friend Module CommonData
    ''' <summary>
    ''' These option texts are also the rule text sent to SplitPolylines, so a field "Len" set to
    ''' Change is sent as "Len=&lt;=;".
    ''' </summary>
    Friend Const NotUsed As String = "Not used"
    Friend Const Change As String = "<="
    Friend Const NewValue As String = "New value"
    Friend Const Copy As String = "Copy"
    Friend Const CopyRenamed As String = "Copy renamed"
    ''' <summary>
    ''' These three values are compared with FieldService.GetFieldTypeName results to decide which
    ''' fields get rows and which option list they get.
    ''' </summary>
    Friend Const IntegerFieldType As String = "Integer"
    Friend Const DoubleFieldType As String = "Real"
    Friend Const OtherFieldType As String = "String"
    ''' <summary>
    ''' CheckOkButton appends the offending field's name to this message.
    ''' </summary>
    Friend Const FieldMustBePaired As String = "Choose the paired field, with the same option, for field "
End Module

''' <summary>
''' The split criteria SplitPolylines compares with (at nodes, by vertex or segment count, into
''' pieces of a length, into equal pieces of at least a length), and the tolerance message.
''' </summary>
Friend Module CYVOVOConst
    ''' <summary>
    ''' These strings go to SplitPolylines as the criterion. Only the node criterion is sent with a
    ''' fixed tolerance of 0.
    ''' </summary>
    Friend Const CritNodes As String = "nodes"
    Friend Const CritVertices As String = "vertices"
    Friend Const CritSegments As String = "segments"
    Friend Const CritLengthEq As String = "length"
    Friend Const CritLengthGT As String = "minlength"
    ''' <summary>
    ''' CheckOkButton shows this when the tolerance is not numeric or is zero or less.
    ''' </summary>
    Friend Const InvTolerance As String = "The tolerance must be a positive number"
End Module
