' Gathers the inputs for copying attributes from polygon layers onto polyline layers and passes
' them to TransferAttributesPolygonsToPolylines. The constructor fills both layer combo boxes
' through LayerService. Choosing an input layer rebuilds pFlexGrid with that layer's fields.
' Choosing a reference layer refills cmbDisFields, and each field picked there is appended to
' pFlexGridSource. A click in column 1 or 2 of pFlexGrid pops up lstOptions or lstFields over the
' cell, and the list handlers write the choice back and keep paired rows in step. cmdFinish_Click
' joins both grids into delimited strings, runs the transfer and shows the shared result dialog.
Imports System.IO
Imports GeoCore
Imports App

''' <summary>
''' Wizard form. cmbLay holds polyline layers, and cmbRefLay holds polygon layers. Both go, with the
''' output path and two field lists, to TransferAttributesPolygonsToPolylines. Finish is enabled
''' only by ValidateParameters, which every input change calls.
''' </summary>
Public Class TransferAttributesPg2PlWizard

    ''' <summary>
    ''' Workspace directory joined with a looked-up string. The field initializer runs before the
    ''' constructor body, so New can build the help address from it.
    ''' </summary>
    Private wizXMLPath As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Single-entry geometry filters for LayerService.LoadLayers. The constructor fills them before
    ''' LoadSourceLayers and LoadRefLayers read them.
    ''' </summary>
    Private polygonGeoTypes As List(Of GeoType)
    Private polylineGeoTypes As List(Of GeoType)
    Private formLoaded As Boolean = False
    ''' <summary>
    ''' Column and row of the last pFlexGrid cell clicked. pFlexGrid_CellClick sets them, and
    ''' lstOptions_Click and lstFields_Click read them to know which cell gets the picked value.
    ''' </summary>
    Private clickedColIdx As Integer
    Private clickedRowIdx As Integer

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim helpURL As String
        ' The help address is a looked-up prefix, then the wizard help file path, then a fragment
        ' naming this wizard's section.
        helpURL = StringTable.Lookup(26263) & wizXMLPath & "#TransferAttributesPgToPl"
        helpBrowser.Navigate(helpURL)

        ' create the list that will hold the output geometry type of the layers we 
        ' want to load up in the overlay layer combo box
        polygonGeoTypes = New List(Of GeoType)
        polygonGeoTypes.Add(GeoType.Polygon)

        ' create the list that will hold the reference geo type of the layers we are
        ' going to load up in the input layer combo box
        polylineGeoTypes = New List(Of GeoType)
        polylineGeoTypes.Add(GeoType.Polyline)

        ' Starts blank, so the label shows only what ValidateParameters later writes.
        labMessage.Text = ""

        ' Load the source layers
        LoadSourceLayers()

        ' Load the refence layers
        LoadRefLayers()

    End Sub

    ' Click on input layer button
    Private Sub cmdPointLayer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInputLayer.Click
        Dim selectedItem As GeoFileItem = Nothing

        Try

            ' A new dialog is made on each click. It starts at the shared input folder setting,
            ' and FilterByPolylineGeoType limits it to polyline layers.
            Dim etFileDlg As New Tools.ValbeLix
            Dim selResult As DialogResult
            Dim layerPath As String
            Dim layerFName As String

            Dim fileDlgInitialPath = AppGlobals.Settings.inputDialogPath

            ' Display the input open file dialog
            etFileDlg.SetPath(fileDlgInitialPath)

            ' Set the filter for the input geometry type
            etFileDlg.Filter = AddressOf FilterByPolylineGeoType
            selResult = etFileDlg.ShowDialog()
            selectedItem = etFileDlg.GeoFileItem

            ' A cancelled dialog leaves GeoFileItem as Nothing, and the combo box is left as it
            ' was.
            If (selectedItem Is Nothing) Then Return

            layerFName = selectedItem.FullFeatureName

            ' A file geodatabase stores its full file name as the next start path, and other types
            ' store the directory part, so the next input dialog reopens there.
            If (selectedItem.FileType = GeoFileType.FileGDB) Then
                AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            ' Add the selected layer name to the input layer combo box and select it
            Dim pIndex = cmbLay.Items.Add(layerFName)
            ' The new item is last, so selecting Count - 1 picks it. That changes cmbLay.Text,
            ' whose TextChanged handler reloads the field grid and revalidates. Picking a layer
            ' that is already listed adds a second entry.
            Dim newIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = newIndex

        Catch ex As Exception

            ' An exception thrown before the Add leaves the combo box unchanged and only shows the
            ' message.
            MsgBox(ex.Message)

        End Try

    End Sub

    ' Filter functions for the open file dialog
    Private Function FilterByPolygonGeoType(item As Tools.FileItem) As Boolean
        ' Accepts only polygon layers, for the cmbRefLay dialog.
        Return (item.GeoItem.GeoType = GeoType.Polygon)
    End Function
    ''' <summary>
    ''' Accepts file geodatabase and shapefile items of any geometry, for the result save dialog.
    ''' </summary>
    Private Function FilterByAllGeoFileTypes(item As Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ' Click on the result layer open file dialog button
    Private Sub cmdResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResult.Click

        Try

            ' verify that the input layer has been selected
            If (cmbLay.Text = String.Empty) Then
                ' An output cannot be chosen before an input layer. The message takes its text and
                ' its title from two looked-up strings.
                MsgBox(StringTable.Lookup(45380), vbOKOnly, StringTable.Lookup(10131))
                Return
            End If

            ' Display the result file save dialog
            Dim etFileDlg As New Tools.ValbeLix
            Dim fileDlgInitialPath = AppGlobals.Settings.outputDialogPath
            Dim fullFileLayerName As String
            Dim resultLayerPath As String

            etFileDlg.SetPath(fileDlgInitialPath)
            etFileDlg.Filter = AddressOf FilterByAllGeoFileTypes
            ' Save returns Nothing when no target is picked, and that path ends with an empty
            ' fullFileLayerName below.
            Dim selectedFileItem = etFileDlg.Save()

            If (selectedFileItem IsNot Nothing) Then
                If selectedFileItem.FileType = GeoFileType.FileGDB Then
                    ' Inside a geodatabase, the layer name is joined to the geodatabase path with
                    ' a looked-up separator. A shapefile uses its own file name.
                    fullFileLayerName = selectedFileItem.FullFileName & StringTable.Lookup(5310) & selectedFileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = selectedFileItem.FullFileName
                Else
                    fullFileLayerName = selectedFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(selectedFileItem.FullFileName)
                End If

                ' verify the result layer
                If (PathValidator.IsValidPath(fullFileLayerName, StringTable.Lookup(1586)) = True) Then

                    Dim resultLayerIsDeleted As Boolean = LayerService.IsLayerFileValid(fullFileLayerName)
                    If Not resultLayerIsDeleted Then
                        MsgBox(StringTable.Lookup(45431) & fullFileLayerName)
                        fullFileLayerName = String.Empty
                    End If
                End If

            Else
                fullFileLayerName = String.Empty
            End If

            ' Set the full output path and file name
            resultLayerPath = LayerService.BuildResultPath(fullFileLayerName)
            txtResult.Text = resultLayerPath

            ' Called directly so that validation also runs when the result text came out the same
            ' as before.
            ValidateParameters()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Any failure clears the result box, so the next validation refuses Finish.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ' Click the finish button and generate the result layer
    Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click
        Dim wizardRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim layFName As String
        Dim refPolyFName As String
        Dim resultFName As String
        Dim message As String

        ' This is a secondary parameter validation because during the ValidateParameters()
        ' call the Finish button should be disable if the validation fails 
        layFName = cmbLay.Text
        refPolyFName = cmbRefLay.Text
        resultFName = txtResult.Text
        message = ""

        ' If CheckLayerSelection rejects the input layer, its message appears in the shared result
        ' dialog placed over this form. The wizard then closes without running the transfer.
        If (InputValidator.CheckLayerSelection(layFName, message, "") = False) Then
            AppContext.MainForms.ResultDialog.labRes.Text = message
            ' The Manual start position is needed for the Left and Top copied from this form to
            ' take effect.
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Dispose()
            Return
        End If

        Dim row As Integer
        Dim sourceFldName As String
        Dim refFldName As String
        Dim linkFldName As String

        ' fieldNameTransfAttrsDct maps each source field to its option and link. Its Add throws if
        ' the same source field name comes up twice.
        Dim fieldNameTransfAttrsDct As New Dictionary(Of String, String)
        Dim pairedSelectedFieldsDct As New Dictionary(Of String, String)
        Dim fieldNamesList As String = String.Empty

        ' Generate a list of matching fields with the format FromField1,ToField1;FromField2,ToField2;... 
        ' with at least one To field
        For row = 0 To pFlexGrid.RowCount - 1

            ' Column 0 holds the input field name and column 1 the chosen option. LoadInputFields
            ' fills both for every row, so ToString has a value here.
            sourceFldName = pFlexGrid.Rows(row).Cells(0).Value.ToString

            refFldName = pFlexGrid.Rows(row).Cells(1).Value.ToString

            ' Rows with an empty option are skipped. Each kept row writes source and option, plus
            ' the link field when column 2 has one, joined by one looked-up separator and closed
            ' by another. Example: rows (A, x) and (B, y, C) give A<sep>x<end>B<sep>y<sep>C<end>.
            If Len(refFldName) <> 0 Then
                ' With three grid columns, the row's link cell decides whether the three-part or
                ' the two-part form is written.
                If pFlexGrid.ColumnCount = 3 Then
                    linkFldName = pFlexGrid.Rows(row).Cells(2).Value.ToString

                    If Len(linkFldName) <> 0 Then
                        ' Each pair is written once. Row A linking to B writes A and records B.
                        ' When row B, linking back to A, comes up, B is already recorded, so it is
                        ' skipped.
                        If Not pairedSelectedFieldsDct.ContainsKey(sourceFldName) Then
                            fieldNameTransfAttrsDct.Add(sourceFldName, refFldName & StringTable.Lookup(10064) & linkFldName)
                            fieldNamesList = fieldNamesList & sourceFldName & StringTable.Lookup(7802) & refFldName & StringTable.Lookup(7802) &
                                linkFldName & StringTable.Lookup(5274)

                            ' Keep track of paired fields in pairedSleectedFieldsDct to avoid duplicates
                            If Not pairedSelectedFieldsDct.ContainsKey(linkFldName) Then
                                pairedSelectedFieldsDct.Add(linkFldName, StringTable.Lookup(52713))
                            End If
                        End If
                    Else
                        ' The link cell is empty, so only source and option are written.
                        fieldNameTransfAttrsDct.Add(sourceFldName, refFldName)
                        fieldNamesList = fieldNamesList & sourceFldName & StringTable.Lookup(7802) & refFldName & StringTable.Lookup(5274)
                    End If
                Else
                    fieldNameTransfAttrsDct.Add(sourceFldName, refFldName)
                    fieldNamesList = fieldNamesList & sourceFldName & StringTable.Lookup(7802) & refFldName & StringTable.Lookup(5274)
                End If

            End If

        Next

        Dim nbrFieldNameList As String = String.Empty
        Dim nbrFieldNamesDct As New Dictionary(Of String, String)
        Dim colIdx As Integer
        Dim numbrObjFld As String

        ' Each distinct field name in pFlexGridSource is written once and followed by the end
        ' string. A field added twice to that grid still yields one entry.
        For colIdx = 0 To pFlexGridSource.RowCount - 1

            numbrObjFld = pFlexGridSource.Rows(colIdx).Cells(0).Value.ToString

            If Not nbrFieldNamesDct.ContainsKey(numbrObjFld) Then
                nbrFieldNamesDct.Add(numbrObjFld, StringTable.Lookup(11832))
                nbrFieldNameList = nbrFieldNameList & numbrObjFld & StringTable.Lookup(5274)
            End If

        Next

        ' A return of 0 counts as success, and any other value counts as failure.
        Dim iReturn = wizardRun.TransferAttributesPolygonsToPolylines(layFName, refPolyFName, resultFName, fieldNamesList, nbrFieldNameList)

        If iReturn = 0 Then
            ResultStore.SaveResultPath(resultFName)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ' On failure, the stored result path is blanked, so no earlier path stays current.
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)

        End If

        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner

        AppContext.MainForms.ResultDialog.ShowDialog()
        ' The wizard closes and disposes itself only after the modal result dialog returns.
        Me.Close()
        Dispose()

    End Sub

    ' Click the Close button
    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Each change of input text rebuilds the field grid before validating, so validation sees the
    ''' new layer's fields. Options chosen for the previous layer are lost.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        LoadInputFields()
        ValidateParameters()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        ValidateParameters()
    End Sub
    '
    ' DataGridView for paired fields
    '
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            ' Header clicks come in with RowIndex -1 and are ignored.
            If e.RowIndex = -1 Then Return

            clickedColIdx = e.ColumnIndex
            clickedRowIdx = e.RowIndex
            ' A cell with no value makes ToString throw. The empty Catch at the end then leaves
            ' both lists hidden.
            Dim clickedCellText As String = pFlexGrid(clickedColIdx, clickedRowIdx).Value.ToString

            ' Hide options listbox
            lstOptions.Visible = False
            ' Both lists are hidden on every click, so only the list for the clicked column can
            ' reappear.
            lstFields.Visible = False

            If clickedRowIdx > -1 Then

                ' Hide options listbox
                lstOptions.Visible = False

                ' In column 1, the options offered depend on the input field's type as
                ' FieldService reports it. The two arrays share three entries and differ only in
                ' the second. A type that matches neither looked-up name keeps the previous
                ' DataSource.
                If clickedColIdx = 1 Then

                    ' Listbox dimensions and location
                    Dim rect As Rectangle = pFlexGrid.GetCellDisplayRectangle(clickedColIdx, clickedRowIdx, True)
                    Dim fieldName As String = pFlexGrid(0, clickedRowIdx).Value.ToString
                    Dim fieldType As String
                    Dim typeIdx As Integer = 0
                    Dim fieldIdx As Integer = 0

                    fieldType = FieldService.GetFieldTypeName(cmbLay.Text, fieldName, typeIdx, fieldIdx)

                    ' The cell rectangle is offset by the grid's Left and Top to place the list
                    ' over the clicked cell.
                    Dim locX = pFlexGrid.Left + rect.Left
                    Dim locY = pFlexGrid.Top + rect.Top
                    Dim cellWidth = pFlexGrid.Item(clickedColIdx, clickedRowIdx).Size.Width
                    Dim lstOptionsHeight As Integer
                    Dim borderList As String() = {StringTable.Lookup(52722), StringTable.Lookup(52731), StringTable.Lookup(52742), StringTable.Lookup(52773)}
                    Dim nonBorder As String() = {StringTable.Lookup(52722), StringTable.Lookup(52798), StringTable.Lookup(52742), StringTable.Lookup(52773)}

                    If fieldType = StringTable.Lookup(8183) Then
                        lstOptions.DataSource = nonBorder
                    ElseIf fieldType = StringTable.Lookup(8170) Then
                        lstOptions.DataSource = borderList
                    End If

                    ' The height is 15 per item for up to five items and 80 above five, then
                    ' scaled. Either four-entry array gives 60 before scaling.
                    If lstOptions.Items.Count > 5 Then
                        lstOptionsHeight = 80
                    Else
                        lstOptionsHeight = lstOptions.Items.Count * 15
                    End If

                    lstOptions.Location = New System.Drawing.Point(locX, locY)
                    lstOptions.Width = cellWidth
                    lstOptions.Height = CInt(lstOptionsHeight * ProductConstants.DefaultScale)
                    ' Preselects the cell's current value so the list opens on it.
                    lstOptions.SelectedItem = clickedCellText
                    lstOptions.Visible = True
                ElseIf clickedColIdx = 2 Then

                    ' Listbox dimensions and location
                    Dim rect As Rectangle = pFlexGrid.GetCellDisplayRectangle(clickedColIdx, clickedRowIdx, True)
                    Dim fieldName As String = pFlexGrid(0, clickedRowIdx).Value.ToString
                    Dim rowCboxValue As String = pFlexGrid(1, clickedRowIdx).Value.ToString

                    ' Column 2 opens only for rows using one of the two linking options. It then
                    ' lists every other input field whose type matches the name that selects
                    ' nonBorder above.
                    If rowCboxValue = StringTable.Lookup(52742) Or rowCboxValue = StringTable.Lookup(52773) Then

                        lstFields.Items.Clear()

                        Dim idx As Integer
                        Dim objFieldName As String
                        Dim objFieldType As String
                        For idx = 0 To pFlexGrid.Rows.Count - 1
                            objFieldName = pFlexGrid(0, idx).Value.ToString

                            ' The clicked row's own field is left out, so a field cannot link to
                            ' itself.
                            If idx = clickedRowIdx Then
                                Continue For
                            End If

                            Dim typeIdx As Integer = 0
                            Dim fieldIdx As Integer = 0
                            objFieldType = FieldService.GetFieldTypeName(cmbLay.Text, objFieldName, typeIdx, fieldIdx)

                            If objFieldType = StringTable.Lookup(8183) Then
                                lstFields.Items.Add(objFieldName)
                            End If
                        Next

                        Dim locX = pFlexGrid.Left + rect.Left
                        Dim locY = pFlexGrid.Top + rect.Top
                        Dim cellWidth = pFlexGrid.Item(clickedColIdx, clickedRowIdx).Size.Width
                        ' The height is a fixed 80 before scaling, whatever the number of fields.
                        Dim lstOptionsHeight As Integer = 80

                        lstFields.Location = New System.Drawing.Point(locX, locY)
                        lstFields.Width = cellWidth
                        lstFields.Height = CInt(lstOptionsHeight * ProductConstants.DefaultScale)
                        lstFields.SelectedItem = clickedCellText
                        lstFields.Visible = True
                    End If

                End If

            End If
        Catch
        End Try

    End Sub

    Private Sub lstOptions_Click(sender As Object, e As EventArgs) Handles lstOptions.Click

        ' Writes the picked option into the cell remembered by pFlexGrid_CellClick.
        pFlexGrid(clickedColIdx, clickedRowIdx).Value = lstOptions.Text
        lstOptions.Visible = False

        Dim rowIdx As Integer
        Dim rowValue As String
        Dim linkVisible As Boolean = False
        ' Rescans every row. Column 2 is shown if any row uses a linking option, and rows that do
        ' not use one lose their link. The former partner still names such a row, so validation
        ' flags the partner until it is changed too.
        For rowIdx = 0 To pFlexGrid.Rows.Count - 1
            rowValue = pFlexGrid(1, rowIdx).Value.ToString
            If rowValue = StringTable.Lookup(52742) Or rowValue = StringTable.Lookup(52773) Then
                linkVisible = True
            Else
                pFlexGrid(2, rowIdx).Value = String.Empty
            End If
        Next

        If linkVisible Then
            pFlexGrid.Columns(2).Visible = True
        Else
            pFlexGrid.Columns(2).Visible = False
        End If

        ValidateParameters()

    End Sub

    Private Sub lstFields_Click(sender As Object, e As EventArgs) Handles lstFields.Click
        ' Writes the picked link, then mirrors the pairing. If A is linked to B, B's row gets A's
        ' option in column 1 and A in column 2.
        pFlexGrid(clickedColIdx, clickedRowIdx).Value = lstFields.Text
        lstFields.Visible = False

        Dim fieldIdx As Integer
        Dim rowFieldType As String = pFlexGrid(1, clickedRowIdx).Value.ToString
        Dim rowFieldName As String = pFlexGrid(0, clickedRowIdx).Value.ToString
        ' Read after the write above, so it holds the field just picked.
        Dim rowLinkField As String = pFlexGrid(2, clickedRowIdx).Value.ToString
        Dim rowValue As String

        For fieldIdx = 0 To pFlexGrid.Rows.Count - 1
            rowValue = pFlexGrid(0, fieldIdx).Value.ToString
            If rowValue = rowLinkField Then
                pFlexGrid(1, fieldIdx).Value = rowFieldType
                pFlexGrid(2, fieldIdx).Value = rowFieldName
            End If
        Next

        ValidateParameters()

    End Sub

    ' Validate the input parameters and allow the use of the finish button.
    Private Sub ValidateParameters()

        ' Checks run in a fixed order: input name, input path, result name, reference name,
        ' reference path, then the grid pairs. The first failure sets the message, disables Finish
        ' and returns, so only one problem shows at a time.
        Dim layName As String = cmbLay.Text
        Dim resultLayer As String = txtResult.Text

        ' verify that a input layer has been selected
        If Trim(layName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If

        ' verify that the layer path exists
        Dim pathExists = PathValidator.IsValidPath(layName, StringTable.Lookup(1586))

        If (pathExists = False) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If

        ' verify that a result layer file name has been selected
        If Trim(resultLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If

        ' verify that a reference layer has been selected
        Dim refLayer As String = cmbRefLay.Text

        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(51033)
            cmdFinish.Enabled = False
            Return
        End If

        ' verify that the path to the reference layer exists
        Dim pathExistsB = PathValidator.IsValidPath(refLayer, StringTable.Lookup(1586))

        If (pathExistsB = False) Then
            labMessage.Text = StringTable.Lookup(51092)
            cmdFinish.Enabled = False
            Return
        End If

        ' Declared outside the loop, so a row with an empty cell keeps the previous row's value
        ' for that column.
        Dim type As String = String.Empty
        Dim fieldName As String = String.Empty
        Dim numericFieldName As String = String.Empty
        Try
            Dim idx As Integer

            For idx = 0 To pFlexGrid.Rows.Count - 1
                If pFlexGrid(0, idx).Value IsNot Nothing Then
                    fieldName = pFlexGrid(0, idx).Value.ToString
                End If
                If pFlexGrid(1, idx).Value IsNot Nothing Then
                    type = pFlexGrid(1, idx).Value.ToString
                End If
                If pFlexGrid(2, idx).Value IsNot Nothing Then
                    numericFieldName = pFlexGrid(2, idx).Value.ToString
                End If
                ' A linking row needs a partner in column 2. The partner row must carry the same
                ' option and name this row back. For example, A linked to B passes only if B has
                ' the same option and links to A. A partner name that no row holds is not rejected
                ' by the inner loop.
                If type = StringTable.Lookup(52742) Or type = StringTable.Lookup(52773) Then
                    If Trim(numericFieldName).Length = 0 Then
                        labMessage.Text = StringTable.Lookup(52819) & fieldName
                        cmdFinish.Enabled = False
                        Return
                    Else
                        Dim idy As Integer
                        Dim linkFieldName As String
                        Dim linkFieldType As String
                        Dim linkFieldLinkFld As String
                        For idy = 0 To pFlexGrid.Rows.Count - 1
                            If idy = idx Then
                                Continue For
                            End If
                            linkFieldName = pFlexGrid(0, idy).Value.ToString
                            If linkFieldName = numericFieldName Then
                                linkFieldType = pFlexGrid(1, idy).Value.ToString
                                linkFieldLinkFld = pFlexGrid(2, idy).Value.ToString
                                If linkFieldType <> type Or linkFieldLinkFld <> fieldName Then
                                    labMessage.Text = StringTable.Lookup(52819) & fieldName
                                    cmdFinish.Enabled = False
                                    Return
                                End If
                            End If
                        Next
                    End If
                Else
                    ' Validation also clears the link on every row that is not using a linking
                    ' option.
                    pFlexGrid(2, idx).Value = String.Empty
                End If
            Next

        Catch
            ' Any exception while reading the grid, such as an empty cell read in the inner loop,
            ' disables Finish and leaves the message unchanged.
            cmdFinish.Enabled = False
            Return
        End Try

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ' Load the source layer names to the corresponding combobox
    Private Sub LoadSourceLayers()

        ' Create the list of Geo layer file names to be loaded
        Dim layerFNames = New Collection
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to
            ' Count. Nothing or an empty collection adds no items.
            layerFNames = LayerService.LoadLayers(polylineGeoTypes)

            If layerFNames Is Nothing = False Then
                If layerFNames.Count > 0 Then
                    Dim idx As Integer
                    For idx = 1 To layerFNames.Count
                        Dim index = cmbLay.Items.Add(layerFNames(idx))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' Load the reference layer names to the corresponding combobox
    Private Sub LoadRefLayers()
        ' Create the list of Geo layer file names to be loaded
        Dim layerFNames = New Collection
        Try
            layerFNames = LayerService.LoadLayers(polygonGeoTypes)

            If layerFNames Is Nothing = False Then
                If layerFNames.Count > 0 Then
                    Dim idx As Integer
                    For idx = 1 To layerFNames.Count
                        cmbRefLay.Items.Add(layerFNames(idx))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ' Load the field names of the input layer to the paired fields grid
    Private Sub LoadInputFields()
        ' Get the input layer selected by the user from the combobox
        Dim inputLayerFileName = cmbLay.Text
        Dim fieldNames As List(Of String)
        ' Remove the rows of the previously loaded layer
        pFlexGrid.Rows.Clear()
        Dim fieldType As String
        Dim idx As Integer
        Dim fieldIdx As Integer
        Dim typeIdx As Integer

        ' verify that an input layer was selected
        If inputLayerFileName.Length = 0 Then
            Return
        End If

        ' Get the list of field names of the input layer
        fieldNames = FieldService.GetFieldNamesList(inputLayerFileName, StringTable.Lookup(8196), False)

        ' Nothing from GetFieldNamesList leaves the grid empty, because it was already cleared
        ' above.
        If fieldNames Is Nothing Then
            Return
        End If

        idx = 0
        fieldIdx = 0
        typeIdx = 0

        For Each fieldName As String In fieldNames

            ' Fields whose type matches the 8244 lookup get no row. The 8183 type starts at the
            ' second entry of nonBorder, and every other type starts at the entry both arrays
            ' share first.
            fieldType = FieldService.GetFieldTypeName(inputLayerFileName, fieldName, typeIdx, fieldIdx)

            If fieldType <> StringTable.Lookup(8244) Then
                Dim pIdx As Integer = pFlexGrid.Rows.Add()
                ' idx counts only the rows added to the grid, which was cleared above, so it
                ' equals the new row's index.
                pFlexGrid(0, idx).Value = fieldName

                If fieldType = StringTable.Lookup(8170) Then
                    pFlexGrid(1, idx).Value = StringTable.Lookup(52722)
                ElseIf fieldType = StringTable.Lookup(8183) Then
                    pFlexGrid(1, idx).Value = StringTable.Lookup(52798)
                Else
                    pFlexGrid(1, idx).Value = StringTable.Lookup(52722)
                End If

                idx = idx + 1
            End If

        Next

    End Sub

    Private Sub LinkField_KeyPress(ByVal sender As Object,
    ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtBox As TextBox = CType(sender, TextBox)
        Dim InChar As Char = e.KeyChar
        ' Handled takes the result of FilterKeyChar, so a True result drops the keystroke.
        e.Handled = NativeMethods.FilterKeyChar(txtBox, InChar, False)
    End Sub

    Private Sub LinkField_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ValidateParameters()
    End Sub

    ' Opens the Input Layer Dialog box
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Dim selectedItem As GeoFileItem = Nothing

        Try

            Dim eFileDlg As New Tools.ValbeLix
            Dim selResult As DialogResult
            Dim layerPath As String
            Dim layerFName As String

            Dim fileDlgInitialPath = AppGlobals.Settings.inputDialogPath

            ' Display the input open file dialog
            eFileDlg.SetPath(fileDlgInitialPath)
            ' Only polygon layers are offered. This dialog shares inputDialogPath with the cmbLay
            ' dialog, so each opens where the other was last used.
            eFileDlg.Filter = AddressOf FilterByPolygonGeoType
            selResult = eFileDlg.ShowDialog()
            selectedItem = eFileDlg.GeoFileItem

            If (selectedItem Is Nothing) Then Return

            layerFName = selectedItem.FullFeatureName

            If (selectedItem.FileType = GeoFileType.FileGDB) Then
                AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            Dim index = cmbRefLay.Items.Add(layerFName)
            Dim newIndex As Integer = cmbRefLay.Items.Count - 1
            ' Selecting the new item changes cmbRefLay.Text. Its handler then empties
            ' pFlexGridSource and refills cmbDisFields before this call validates again.
            cmbRefLay.SelectedIndex = newIndex

            ValidateParameters()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterByPolylineGeoType(item As Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polyline)
    End Function


    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        ' The chosen numeric fields are emptied before cmbDisFields is refilled for the new
        ' reference layer.
        pFlexGridSource.Rows.Clear()
        LoadNumericFields()
        ValidateParameters()
    End Sub

    Private Sub LoadNumericFields()
        'Clear values in cmbdisplayfields
        cmbDisFields.Items.Clear()

        'initializing variables
        Dim refLayerFileName = cmbRefLay.Text
        Dim numericFieldNames As List(Of String)

        ' verify that something was selected
        If refLayerFileName.Length = 0 Then
            Return
        End If

        ' Lists the reference fields that pass the 8148 lookup filter. Nothing leaves cmbDisFields
        ' empty.
        numericFieldNames = FieldService.GetFieldNamesList(refLayerFileName, StringTable.Lookup(8148), False)

        If numericFieldNames Is Nothing Then
            Return
        End If

        For Each fieldName As String In numericFieldNames
            Dim index = cmbDisFields.Items.Add(fieldName)
        Next
    End Sub

    Private Sub cmbDisFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' SelectedIndex -1, meaning no item is selected, is ignored.
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub

        Dim refLayerFileName = cmbRefLay.Text
        If refLayerFileName.Length = 0 Then
            Return
        End If

        Dim fieldName = cmbDisFields.Text

        'Check count of pFlexGridSource
        Dim rowcount = pFlexGridSource.Rows.Count

        ' verify that the field type is valid
        Dim typeIdx As Integer = 0
        Dim fieldIdx As Integer = 0
        Dim fieldType As String = FieldService.GetFieldTypeName(refLayerFileName, fieldName, typeIdx, fieldIdx)

        ' A field whose type matches the 8244 lookup is not added. The combo text is still cleared
        ' and validation still runs.
        If fieldType <> StringTable.Lookup(8244) Then
            pFlexGridSource.Rows.Add()
            ' Rows.Count read before Add is the new row's index. The same field can be added more
            ' than once, and cmdFinish_Click keeps only the first.
            pFlexGridSource(0, rowcount).Value = fieldName
        End If

        ' The combo box text is reset after each pick.
        cmbDisFields.Text = ""

        ValidateParameters()

    End Sub
End Class
