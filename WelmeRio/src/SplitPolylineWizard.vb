''' <summary>
''' A wizard form that gathers a polyline input layer, a reference layer, a result layer name and
''' per-field options, then hands them to a split run. Both layer combos are filled from loaded
''' layers when the form is built, or extended through file dialogs. Changing the input layer
''' rebuilds the field grid. Clicking grid column 1 or 2 opens a list box over that cell, and the
''' choice is written back using the remembered cell. Nearly every edit calls CheckValidEntry, the
''' only place that enables Finish; Finish then turns the grid into a "field/option[/paired]|"
''' string and passes it on with the tolerance.
''' </summary>
Public Class SplitPolylineWizard
    ''' <summary>
    ''' Built as a field initializer, so the path is fixed when the instance is created, before the
    ''' constructor body runs and navigates to it.
    ''' </summary>
    Private htmlPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\" & "Directory\help\" & "XXX.htm"

    ''' <summary>
    ''' Geometry types passed to LoadLayers for the input combo; only polylines are offered.
    ''' </summary>
    Private lineLayers As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' Geometry types passed to LoadLayers for the reference combo; these are the same four types
    ''' that isRefLayer accepts in the browse dialog.
    ''' </summary>
    Private refLayers As List(Of GeoCore.GeoType)
    Private InitialisingForm As Boolean = False
    ''' <summary>
    ''' Cell last clicked in the grid, set by pFlexGrid_CellClick. lstOptions_Click and
    ''' lstFields_Click use it to know which cell receives the chosen value.
    ''' </summary>
    Private FlexGridColumn As Integer
    Private FlexGridRow As Integer
    ''' <summary>
    ''' The grid's two options that pair a field with a partner field (a from-to range the engine
    ''' interpolates along the pieces; it finds the partner after the last "=" or "/" of the rule,
    ''' so neither option holds those), and the checks' messages.
    ''' </summary>
    Private Const needsSplitText As String = "Needs split"
    Private Const tooSmallText As String = "Too small"
    Private Const parameterError As String = "The tolerance must be a positive number"
    ''' <summary>
    ''' Ends with a space because the offending field name is appended to it in CheckValidEntry.
    ''' </summary>
    Private Const pairedFieldError As String = "Choose the paired field, with the same option, for field "

    Public Sub New()
        InitializeComponent()
        ' The help page is loaded from the workspace path as a local file URL.
        helpBrowser.Navigate("file://" & htmlPath)

        ' The type lists must exist before FillFeatureLayers and FillReferenceLayers run, because
        ' both pass them to LoadLayers.
        lineLayers = New List(Of GeoCore.GeoType)
        lineLayers.Add(GeoCore.GeoType.Polyline)

        refLayers = New List(Of GeoCore.GeoType)
        refLayers.Add(GeoCore.GeoType.Polyline)
        refLayers.Add(GeoCore.GeoType.Polygon)
        refLayers.Add(GeoCore.GeoType.Point)
        refLayers.Add(GeoCore.GeoType.Multipoint)


        ' The message label starts empty; CheckValidEntry fills it once the user starts choosing.
        labMessage.Text = ""
        FillFeatureLayers()
        FillReferenceLayers()


    End Sub

    ''' <summary>
    ''' Lets the user browse for a polyline layer that is not in the combo. It stores the folder for
    ''' the next browse, then appends the layer to the combo and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim pFeatureLay As String
            Dim pGeoFileItem As GeoCore.GeoFileItem


            Dim pDialog As New GeoCore.Tools.ValbeLix
            Dim pathName As String = App.AppGlobals.Settings.inputDialogPath
            pDialog.SetPath(pathName)

            ' The dialog lists only items for which isPolylineLayer returns True.
            pDialog.Filter = AddressOf Me.isPolylineLayer

            Dim pResult As DialogResult = pDialog.ShowDialog

            ' Whether a layer was picked is judged by GeoFileItem being Nothing, not by the dialog
            ' result.
            pGeoFileItem = pDialog.GeoFileItem

            If pGeoFileItem Is Nothing Then
                Exit Sub
            End If


            pFeatureLay = pGeoFileItem.FullFeatureName

            ' For a FileGDB the remembered path is the container itself, so the next browse
            ' reopens inside it. For other files it is the containing directory.
            If (pGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                App.AppGlobals.Settings.inputDialogPath = pGeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(pGeoFileItem.FullFileName)
            End If

            ' The item is appended without a duplicate check, so browsing to the same layer twice
            ' lists it twice.
            cmbLay.Items.Add(pFeatureLay)
            Dim index As Integer = cmbLay.Items.Count - 1

            ' Selecting the new item changes the combo text, which fires cmbLay_TextChanged and so
            ' rebuilds the grid and revalidates.
            cmbLay.SelectedIndex = index

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function isPolylineLayer(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    ''' <summary>
    ''' Save-dialog filter that accepts FileGDB and shapefile targets.
    ''' </summary>
    Private Function isOutputLayer(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Picks the result location through a save dialog, checks it, and writes the built result path
    ''' into txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try

            ' The result can be chosen only after an input layer is set.
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox("Select Feature Layer first!", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            Dim pNewLayText As String
            Dim pEndsWithDir As Boolean
            Dim pFileExists As Boolean

            Dim pFileDialog As GeoCore.Tools.ValbeLix
            pFileDialog = New GeoCore.Tools.ValbeLix
            Dim pathName As String = App.AppGlobals.Settings.outputDialogPath
            pFileDialog.SetPath(pathName)
            pFileDialog.Filter = AddressOf Me.isOutputLayer

            ' A Nothing result takes the Else branch and leaves the name empty.
            Dim pGeoFileItem As GeoCore.GeoFileItem = pFileDialog.Save

            If Not pGeoFileItem Is Nothing Then
                If (pGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                    ' Container results are written as "container\layer" (the layer sign); file
                    ' results use the full file name.
                    pNewLayText = pGeoFileItem.FullFileName & App.AppGlobals.LayerSign & pGeoFileItem.LayerName

                    App.AppGlobals.Settings.outputDialogPath = pGeoFileItem.FullFileName
                Else
                    pNewLayText = pGeoFileItem.FullFileName

                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(pGeoFileItem.FullFileName)
                End If

                ' The existence check runs only when IsValidPath passes. If IsValidPath fails, the
                ' text is kept unchanged; if the layer file check fails, the name is blanked.
                pEndsWithDir = App.PathValidator.IsValidPath(pNewLayText, "Result Layer")

                If pEndsWithDir Then

                    pFileExists = App.LayerService.IsLayerFileValid(pNewLayText)

                    If pFileExists = False Then
                        MsgBox("Directory does not exist!" & vbCrLf & pNewLayText)
                        pNewLayText = String.Empty
                    End If
                End If

            Else
                pNewLayText = String.Empty
            End If

            ' Even an empty name is passed through BuildResultPath before it is shown.
            Dim pzNewLayText As String = App.LayerService.BuildResultPath(pNewLayText)
            txtResult.Text = pzNewLayText
            ' Called explicitly because TextChanged does not fire when the new text equals the old
            ' one.
            CheckValidEntry()

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the box makes CheckValidEntry report a missing result layer.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Runs the split with the current selections, reports the outcome in the shared ResultDialog,
    ''' and closes the wizard in every path.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' This local named "app" hides the App namespace for the rest of the method, which is why
        ' the later calls go through Global.App.
        Dim app As New AlneRix.CYVOVOOutRun(True, "wizSplitPline")
        Dim pLineLayer As String = cmbLay.Text
        Dim pRefLayerName As String = cmbRefLay.Text
        Dim pNewLayerName As String = txtResult.Text
        Dim pMsg As String = ""
        ' On a failed layer check the message goes to ResultDialog and the wizard closes without
        ' running the split.
        If Not Global.App.InputValidator.CheckLayerSelection(pLineLayer, pMsg, "") Then
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = pMsg

            ' ResultDialog is placed at the wizard's position and given the wizard's owner,
            ' because the wizard is closed and disposed right after the dialog returns.
            Global.App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            Global.App.AppContext.MainForms.ResultDialog.Left = Me.Left
            Global.App.AppContext.MainForms.ResultDialog.Top = Me.Top
            Global.App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            Global.App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        'Fill out dfTolerance parameter from tolerance text control value if numeric
        Dim pTexValue As String = txtTol.Text
        ' Text that is not numeric becomes 0. CheckValidEntry blocks that only for point and
        ' multipoint references; for other reference types the hidden box's text is passed as is.
        Dim IsNum As Boolean = IsNumeric(pTexValue)
        Dim dfTolerance As Double
        If IsNum = True Then
            ' Relies on the implicit String-to-Double conversion, guarded by IsNumeric.
            dfTolerance = pTexValue
        Else

            dfTolerance = 0
        End If

        Dim pTextField, pTextRefField, pPairedField As String
        Dim pFlexgridRows As Integer
        Dim pDicAttribute As New Dictionary(Of String, String)
        Dim pDicRefFields As New Dictionary(Of String, String)
        Dim pTextFields As String = String.Empty

        ' Every grid row becomes one "|"-terminated entry. For example, a numeric field Width left
        ' at " " gives "Width/ |".
        pFlexgridRows = pFlexGrid.RowCount - 1
        For Rows As Integer = 0 To pFlexgridRows
            pTextField = pFlexGrid.Rows(Rows).Cells(0).Value.ToString
            pTextRefField = pFlexGrid.Rows(Rows).Cells(1).Value.ToString

            ' The defaults from FillFlexGrid are " " and " <= ", which are not empty, so untouched
            ' rows still get through and are written.
            If Len(pTextRefField) = 0 Then
                'Leave checkboxes and fields unchecked
            Else
                'User has checked transfer checkbox-
                If pFlexGrid.ColumnCount = 3 Then
                    'next column - hidden pairedfield value
                    pPairedField = pFlexGrid.Rows(Rows).Cells(2).Value.ToString
                    ' A paired row is written only once. If Width is "Needs split" with Length and
                    ' Length points back to Width, Width's row adds "Width/Needs split/Length|"
                    ' and records Length. Length's row is then skipped because its key is already
                    ' recorded.
                    If Len(pPairedField) <> 0 Then
                        If (pDicRefFields.ContainsKey(pTextField) = False) Then
                            'if ref list does not contain reference field in line layer
                            pDicAttribute.Add(pTextField, pTextRefField & "," & pPairedField)
                            pTextFields += pTextField & "/" & pTextRefField & "/" & pPairedField & "|"

                            If (pDicRefFields.ContainsKey(pPairedField) = False) Then
                                'make sure list only have every reference field once
                                pDicRefFields.Add(pPairedField, "transferred")
                            End If
                        End If

                    Else
                        ' A row in column-2 mode with no partner is written as "field/option|".
                        pDicAttribute.Add(pTextField, pTextRefField)
                        pTextFields += pTextField & "/" & pTextRefField & "|"
                    End If
                Else
                    ' With no third column, rows are written without a partner part.
                    pDicAttribute.Add(pTextField, pTextRefField)
                    pTextFields += pTextField & "/" & pTextRefField & "|"

                End If
            End If
        Next


        ' A return of 0 is treated as success; any other value is treated as failure.
        Dim res As Integer = app.SplitPolylinesWithLayer(pLineLayer, pRefLayerName, pNewLayerName, dfTolerance, pTextFields)

        If res = 0 Then
            ' Only a successful run stores the result path; a failure clears it.
            Global.App.ResultStore.SaveResultPath(pNewLayerName)
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Split successful."
        Else
            Global.App.ResultStore.ResultPath = ""
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Processing failed. See error messages for possible causes."
        End If

        Global.App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        Global.App.AppContext.MainForms.ResultDialog.Left = Me.Left
        Global.App.AppContext.MainForms.ResultDialog.Top = Me.Top
        Global.App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        Global.App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' The wizard closes and is disposed once the modal ResultDialog is dismissed, whatever the
        ' outcome.
        Me.Close()
        Me.Dispose()

    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Any change to the input layer text, typed or selected, rebuilds the grid, so earlier options
    ''' are lost before revalidation.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        FillFlexGrid()
        CheckValidEntry()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckValidEntry()
    End Sub

    ''' <summary>
    ''' Tracks the clicked cell, hides both pop-up lists, then shows the option list for column 1 or
    ''' the partner-field list for column 2. Clicks on the header row (index -1) are ignored.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            If e.RowIndex = -1 Then Exit Sub
            FlexGridColumn = e.ColumnIndex
            FlexGridRow = e.RowIndex

            ' Convert.ToString turns a cell that was never set into "", so the preselection below
            ' does not throw.
            Dim str As String = Convert.ToString(pFlexGrid.Item(FlexGridColumn, FlexGridRow).Value)
            lstOptions.Visible = False
            lstFields.Visible = False

            If FlexGridRow > -1 Then
                lstOptions.Visible = False
                'pop list box here
                If FlexGridColumn = 1 Then
                    ' The cell rectangle is relative to the grid. Adding the grid's Left and Top
                    ' places the list over the cell in the grid container's coordinates.
                    Dim pRect As Rectangle = pFlexGrid.GetCellDisplayRectangle((FlexGridColumn), FlexGridRow, True)
                    Dim pFieldname As String = pFlexGrid(0, FlexGridRow).Value.ToString

                    Dim dic_result, dic_units As Integer
                    ' The field type picks the option list: "bool" fields get " <= " where numeric
                    ' fields get "=". For any other type, the previous DataSource stays in place.
                    Dim pFieldType As String = App.FieldService.GetFieldTypeName(cmbLay.Text, pFieldname, dic_result, dic_units)

                    Dim pL As Integer = pFlexGrid.Left + pRect.Left
                    Dim pT As Integer = pFlexGrid.Top + pRect.Top
                    Dim pW As Integer = pFlexGrid.Item(FlexGridColumn, FlexGridRow).Size.Width

                    ' A single space, the same default FillFlexGrid writes, so choosing it resets
                    ' the row.
                    Const pNumOptions As String = " "

                    Dim pList_num = New String() {pNumOptions, "=", needsSplitText, tooSmallText}
                    Dim pList_bool = New String() {pNumOptions, " <= ", needsSplitText, tooSmallText}

                    If pFieldType = "bool" Then
                        Me.lstOptions.DataSource() = pList_bool
                    ElseIf pFieldType = "num" Then
                        Me.lstOptions.DataSource() = pList_num
                    End If

                    Dim pH As Integer
                    ' Each list has four entries, so the height is 4 * 15 = 60 before scaling.
                    ' Lists with more than five items are capped at 80.
                    If lstOptions.Items.Count > 5 Then
                        pH = 80
                    Else
                        pH = lstOptions.Items.Count * 15
                    End If


                    lstOptions.Location = New Point(pL, pT)
                    lstOptions.Width = pW
                    lstOptions.Height = pH * App.ProductConstants.DefaultScale
                    lstOptions.SelectedItem = str

                    lstOptions.Visible = True

                ElseIf (FlexGridColumn = 2) Then

                    'get the paired field - column 0 on same row
                    Dim pRect As Rectangle = pFlexGrid.GetCellDisplayRectangle((FlexGridColumn), FlexGridRow, True)
                    Dim pFieldname As String = pFlexGrid(0, FlexGridRow).Value.ToString
                    Dim pChoice As String = pFlexGrid(1, FlexGridRow).Value.ToString

                    ' A partner list appears only for rows set to "Needs split" or "Too small";
                    ' clicking column 2 on other rows shows nothing.
                    If pChoice = needsSplitText Or pChoice = tooSmallText Then
                        lstFields.Items.Clear()
                        Dim dic_result, dic_units As Integer
                        Dim iRow As Integer
                        Dim pCurrentFieldname As String
                        Dim pFieldType As String

                        ' The candidates are every other row whose field type is "bool"; the
                        ' clicked row's own field is excluded. The ByRef outputs are reset before
                        ' each call.
                        For iRow = 0 To pFlexGrid.Rows.Count - 1 'in flexgrid
                            pCurrentFieldname = pFlexGrid(0, iRow).Value.ToString

                            If Not (iRow = FlexGridRow) Then
                                dic_result = 0
                                dic_units = 0
                                pFieldType = App.FieldService.GetFieldTypeName(cmbLay.Text, pCurrentFieldname, dic_result, dic_units)

                                If pFieldType = "bool" Then
                                    lstFields.Items.Add(pCurrentFieldname)
                                End If
                            End If

                        Next

                        Dim pL As Integer = pFlexGrid.Left + pRect.Left
                        Dim pT As Integer = pFlexGrid.Top + pRect.Top
                        Dim pW As Integer = pFlexGrid.Item(FlexGridColumn, FlexGridRow).Size.Width
                        ' Fixed height, whatever the number of candidate fields.
                        Dim pH As Integer = 80

                        lstFields.Location = New Point(pL, pT)
                        lstFields.Width = pW
                        lstFields.Height = pH * App.ProductConstants.DefaultScale
                        lstFields.SelectedItem = str

                        lstFields.Visible = True
                    End If

                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The list is shown only from column 1, so the remembered cell is an option cell. After
    ''' writing it, every row not set to split or too small loses its partner, and column 2 is shown
    ''' only if at least one split row remains.
    ''' </summary>
    Private Sub lstOptions_Click(sender As Object, e As EventArgs) Handles lstOptions.Click

        pFlexGrid.Item(FlexGridColumn, FlexGridRow).Value = lstOptions.Text
        lstOptions.Visible = False

        Dim pCountChangeables As Integer
        Dim pItemText As String
        Dim pEnableTransfer As Boolean = False

        For pCountChangeables = 0 To pFlexGrid.Rows.Count - 1
            pItemText = pFlexGrid(1, pCountChangeables).Value.ToString
            ' For example, if Width changes from "Needs split" to "=" while Length still says
            ' "Needs split" paired with Width, Width's partner is cleared here. CheckValidEntry
            ' then rejects Length, because Width's option no longer matches.
            If pItemText = needsSplitText Or pItemText = tooSmallText Then
                pEnableTransfer = True

            Else
                pFlexGrid(2, pCountChangeables).Value = String.Empty
            End If
        Next

        If pEnableTransfer = True Then
            'Column is invisible - will show if change in this column
            pFlexGrid.Columns(2).Visible = True
        Else
            pFlexGrid.Columns(2).Visible = False

        End If

        ' Runs after the grid is updated, so the pairing rules see the new option.
        CheckValidEntry()

    End Sub

    ''' <summary>
    ''' Writes the chosen partner into column 2 of the clicked row, then mirrors the pair onto the
    ''' partner's row. If Width ("Needs split") picks Length, Length's row becomes "Needs split"
    ''' paired with Width, which satisfies the check in CheckValidEntry.
    ''' </summary>
    Private Sub lstFields_Click(sender As Object, e As EventArgs) Handles lstFields.Click

        'set this cell value as selected field
        pFlexGrid.Item(FlexGridColumn, FlexGridRow).Value = lstFields.Text
        lstFields.Visible = False

        Dim pTextRefField As String = pFlexGrid(1, FlexGridRow).Value.ToString
        Dim pTextField As String = pFlexGrid(0, FlexGridRow).Value.ToString


        Dim pPairedFieldname As String = pFlexGrid(2, FlexGridRow).Value.ToString

        ' Despite its name, Col walks the grid rows.
        For Col = 0 To pFlexGrid.Rows.Count - 1

            Dim pLayerFieldname As String = pFlexGrid(0, Col).Value.ToString
            If pLayerFieldname = pPairedFieldname Then
                pFlexGrid(1, Col).Value = pTextRefField
                pFlexGrid(2, Col).Value = pTextField
            End If
        Next

        CheckValidEntry()

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order: input layer set and valid, result name set, reference
    ''' layer set and valid, positive tolerance for point references, then the grid pairings. The
    ''' first failure shows its message, disables Finish and returns. Finish is enabled only when
    ''' every check passes.
    ''' </summary>
    Private Sub CheckValidEntry()

        Dim pLayer As String = cmbLay.Text
        If Trim(pLayer).Length = 0 Then
            labMessage.Text = "Select Input feature layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not App.PathValidator.IsValidPath(pLayer, "Result Layer") Then
            labMessage.Text = "Layer does not exist - select another input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim pResultLayer As String = txtResult.Text
        If Trim(pResultLayer).Length = 0 Then
            labMessage.Text = "Enter a new result layer name"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            ' The units label follows the input layer's spatial reference and is refreshed only
            ' once a result name exists.
            lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(pLayer)
        End If

        Dim pRefLayer As String = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = "Choose a reference layer"
            cmdFinish.Enabled = False
            Exit Sub
        ElseIf Not App.PathValidator.IsValidPath(pRefLayer, "Result Layer") Then
            labMessage.Text = "Layer does not exist - select another reference layer"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            Dim pGeoTypeName As String = App.LayerService.GetLayerGeoType(pRefLayer)
            ' Tolerance is shown and required only for point and multipoint references. For
            ' example, "0", "-1" or "abc" block Finish and "0.5" passes. For other reference types
            ' the controls are hidden and their text is not checked.
            If pGeoTypeName = "Multipoint" Or pGeoTypeName = "Point" Then
                'set tolerance 
                labTol.Visible = True
                txtTol.Visible = True
                lblUnits.Visible = True

                If IsNumeric(Trim(txtTol.Text)) Then
                    Dim pTol As Double = Convert.ToDouble(Trim(txtTol.Text))
                    If pTol <= 0 Then
                        labMessage.Text = parameterError
                        cmdFinish.Enabled = False
                        Exit Sub
                    End If

                Else
                    labMessage.Text = parameterError
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labTol.Visible = False
                txtTol.Visible = False
                lblUnits.Visible = False
            End If
        End If

        ' Only pPairedField is reset for each row; a Nothing cell in column 0 or 1 keeps the
        ' previous row's value.
        Dim pTransferField As String = String.Empty
        Dim pNewField As String = String.Empty
        Dim pPairedField As String = String.Empty
        Try
            For Col = 0 To pFlexGrid.Rows.Count - 1

                If pFlexGrid(0, Col).Value IsNot Nothing Then
                    pNewField = pFlexGrid(0, Col).Value.ToString
                End If

                If pFlexGrid(1, Col).Value IsNot Nothing Then
                    pTransferField = pFlexGrid(1, Col).Value.ToString
                End If

                pPairedField = String.Empty
                If pFlexGrid(2, Col).Value IsNot Nothing Then
                    pPairedField = pFlexGrid(2, Col).Value.ToString
                End If

                'if field needs splitting - check paired field
                If pTransferField = needsSplitText Or pTransferField = tooSmallText Then

                    ' A split or too-small row must name a partner.
                    If Trim(pPairedField).Length = 0 Then
                        labMessage.Text = pairedFieldError & pNewField
                        cmdFinish.Enabled = False
                        Exit Sub
                    End If

                    ' The partner row must carry the same option and point back. Width ("Needs
                    ' split", Length) passes only if Length's row is ("Needs split", Width).
                    For Col2 = 0 To pFlexGrid.Rows.Count - 1
                        If Not (Col2 = Col) Then
                            Dim pLayerFieldname As String = pFlexGrid(0, Col2).Value.ToString
                            'if got paired field then check to see if same value in other field in grid
                            If pLayerFieldname = pPairedField Then
                                Dim pLayerTextField As String = pFlexGrid(1, Col2).Value.ToString
                                Dim pLayerPairedTextField As String = Convert.ToString(pFlexGrid(2, Col2).Value)
                                If pLayerTextField <> pTransferField Or pLayerPairedTextField <> pNewField Then
                                    labMessage.Text = pairedFieldError & pNewField
                                    cmdFinish.Enabled = False
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                Else
                    'set matching paired field to blank if not needed
                    pFlexGrid(2, Col).Value = String.Empty
                End If

                'If didn't exit during isSplittable processing then OK to finish
            Next

        Catch


        End Try

        ' Reached only when no check returned early.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the input combo from the loaded polyline layers. If LoadLayers returns Nothing, the
    ''' combo is left empty.
    ''' </summary>
    Private Sub FillFeatureLayers()
        Dim pvColLayers As New Collection
        Try

            pvColLayers = App.LayerService.LoadLayers(lineLayers)
            If pvColLayers Is Nothing Then Exit Sub

            If pvColLayers.Count > 0 Then
                ' The result is a VB Collection, which is indexed from 1, hence 1 To Count.
                For nLCounter As Integer = 1 To pvColLayers.Count
                    cmbLay.Items.Add(pvColLayers.Item(nLCounter))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the reference combo from the loaded layers of the four reference types, in the same
    ''' way as FillFeatureLayers.
    ''' </summary>
    Private Sub FillReferenceLayers()
        Dim pvColLayers As New Collection
        Try

            pvColLayers = App.LayerService.LoadLayers(refLayers)
            If pvColLayers Is Nothing Then Exit Sub

            If pvColLayers.Count > 0 Then
                For nLCounter As Integer = 1 To pvColLayers.Count
                    cmbRefLay.Items.Add(pvColLayers.Item(nLCounter))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per usable field of the input layer. The grid is cleared
    ''' first, so an empty or unknown layer leaves it empty.
    ''' </summary>
    Private Sub FillFlexGrid()

        pFlexGrid.Rows.Clear()

        Dim pInputLayer As String = cmbLay.Text

        If pInputLayer.Length = 0 Then
            Exit Sub
        End If

        Dim pFields As List(Of String) = App.FieldService.GetFieldNamesList(pInputLayer, "", False)
        If pFields Is Nothing Then Exit Sub

        Dim pFieldName As String
        Dim nFieldCounter As Integer
        Dim pCanSplit As String
        ' The row index is counted separately because skipped fields add no row. For fields A
        ' (num), B ("Not Suitable") and C (bool), the grid gets row 0 = A with " " and row 1 = C
        ' with " <= ".
        nFieldCounter = 0
        Dim dic_result, dic_units As Integer
        For Each pFieldName In pFields
            pCanSplit = App.FieldService.GetFieldTypeName(pInputLayer, pFieldName, dic_result, dic_units)
            If (pCanSplit <> "Not Suitable") Then
                pFlexGrid.Rows.Add()
                pFlexGrid(0, nFieldCounter).Value = pFieldName
                ' The defaults match entries in the option lists from pFlexGrid_CellClick. Column
                ' 2 is not set here and stays Nothing until validation or a click fills it.
                If pCanSplit = "num" Then
                    pFlexGrid(1, nFieldCounter).Value = " "
                ElseIf pCanSplit = "bool" Then
                    pFlexGrid(1, nFieldCounter).Value = " <= "
                Else
                    pFlexGrid(1, nFieldCounter).Value = " "
                End If
                nFieldCounter = nFieldCounter + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' FilterKeyChar decides whether the key is dropped; setting Handled to True suppresses the
    ''' character.
    ''' </summary>
    Private Sub txtTol_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTol.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(txt, c, False)
    End Sub

    Private Sub txtTol_TextChanged(sender As Object, e As EventArgs) Handles txtTol.TextChanged
        CheckValidEntry()
    End Sub

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click, but filtered to reference geometry types, and it also
    ''' revalidates explicitly after selecting the new item.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim pFeatureLay As String
            Dim pGeoFileItem As GeoCore.GeoFileItem


            Dim pDialog As New GeoCore.Tools.ValbeLix
            Dim pathName As String = App.AppGlobals.Settings.inputDialogPath
            pDialog.SetPath(pathName)

            pDialog.Filter = AddressOf Me.isRefLayer

            pDialog.ShowDialog()
            pGeoFileItem = pDialog.GeoFileItem

            If pGeoFileItem Is Nothing Then
                Exit Sub
            End If

            pFeatureLay = pGeoFileItem.FullFeatureName


            If (pGeoFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                App.AppGlobals.Settings.inputDialogPath = pGeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(pGeoFileItem.FullFileName)
            End If

            cmbRefLay.Items.Add(pFeatureLay)
            Dim index As Integer = cmbRefLay.Items.Count - 1

            cmbRefLay.SelectedIndex = index

            CheckValidEntry()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the same four geometry types listed in refLayers.
    ''' </summary>
    Private Function isRefLayer(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or item.GeoItem.GeoType = GeoCore.GeoType.Multipoint Or item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or item.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Editing or selecting the reference layer can show or hide the tolerance controls, so
    ''' validation is rerun.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        CheckValidEntry()
    End Sub
End Class
