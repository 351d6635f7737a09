' Collects a polyline input layer, a polygon reference layer, an output path, a positive search
' tolerance and a list of reference-layer field names, then passes them to
' CYVOVOOutRun.TransferPolylineAttributes. At construction, each layer combo is filled from the
' layer service, filtered by geometry type, and file dialogs can append more entries. Every change
' to the input, reference, result, tolerance or field grid leads into updateBack. updateBack
' checks the requirements in a fixed order, shows the first unmet one in labMessage and enables
' cmdFinish only when all of them pass. Changing the input layer clears the reference layer, which
' in turn clears the field grid and reloads the field picker, so dependent choices never outlive
' the layer they came from.
Imports GeoCore

Public Class TransferPolylineAttributesWizard
    ''' <summary>
    ''' Help file location: the workspace directory path followed by a string-table entry; the
    ''' constructor wraps it into the URI for the embedded help browser.
    ''' </summary>
    Dim _helpFile As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry filters given to LoadLayers: the input list holds only Polyline and the reference
    ''' list only Polygon.
    ''' </summary>
    Dim _geoPolyFileTypes As List(Of GeoType)
    Dim _geoSqrFileTypes As List(Of GeoType)
    Dim _loadedFromPath As Boolean = False
    Dim _vertexCnt As Integer
    Dim _attributesCnt As Integer
    Dim _attFieldsNames As String
    ''' <summary>
    ''' Конструктор формы
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()

        ' The help URI is the help file path placed between two string-table entries.
        Dim uri As String = App.StringTable.Lookup(26263) + _helpFile + App.StringTable.Lookup(53140)
        helpBrowser.Navigate(uri)

        _geoPolyFileTypes = New List(Of GeoType)
        _geoPolyFileTypes.Add(GeoType.Polyline)

        _geoSqrFileTypes = New List(Of GeoType)
        _geoSqrFileTypes.Add(GeoType.Polygon)

        labMessage.Text = ""

        _attFieldsNames = String.Empty

        ' Both fill methods run after the filter lists above exist, because each one passes its
        ' list to LoadLayers.
        fillLayers()
        fillRefLayers()
    End Sub

    ''' <summary>
    ''' Load Input Layers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillLayers()
        Dim inPolyLaysList As New Collection

        ' Any exception is shown in a message box, and the combo keeps whatever items were added
        ' before it.
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop below runs from 1
            ' to Count; Nothing or an empty collection leaves the combo as it was.
            inPolyLaysList = App.LayerService.LoadLayers(_geoPolyFileTypes)

            If inPolyLaysList Is Nothing Then
                Exit Sub
            Else
                Select Case inPolyLaysList.Count
                    Case Is > 0
                        For k As Integer = 1 To inPolyLaysList.Count
                            cmbLay.Items.Add(inPolyLaysList.Item(k))
                        Next
                    Case Else
                        'skip adding any layers
                        Exit Sub
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Load Input Surface Layers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillRefLayers()
        Dim inSqrLaysList As New Collection

        ' Any exception is shown in a message box, and the combo keeps whatever items were added
        ' before it.
        Try
            ' Same pattern as fillLayers, but with the polygon filter, filling the reference
            ' combo.
            inSqrLaysList = App.LayerService.LoadLayers(_geoSqrFileTypes)

            If inSqrLaysList Is Nothing Then
                Exit Sub
            Else
                Select Case inSqrLaysList.Count
                    Case Is > 0
                        For k As Integer = 1 To inSqrLaysList.Count
                            cmbRefLay.Items.Add(inSqrLaysList.Item(k))
                        Next
                    Case Else
                        'skip adding any layers
                        Exit Sub
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Press Input Layer button to choose the input line layer
    ''' </summary>
    ''' <param name="sender">Input Button</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        'OpenFileDialog
        Try
            Dim fileItem As GeoFileItem = Nothing
            ' The dialog opens at the last remembered input folder and shows only items accepted
            ' by inputDialogFilter; a cancel is detected by GeoFileItem being Nothing, not by the
            ' dialog result.
            Dim fl As New Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            fl.SetPath(dialogPath)
            fl.Filter = AddressOf inputDialogFilter
            Dim res As DialogResult = fl.ShowDialog
            fileItem = fl.GeoFileItem

            If fileItem Is Nothing Then
                Exit Sub
            End If

            Dim FilePath As String = fileItem.FullFeatureName

            ' For a file geodatabase the remembered path is the geodatabase itself; for other
            ' types it is the parent directory, so the next dialog reopens in the same place.
            If fileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName

            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)

            End If

            ' The path is always appended, even if the combo already lists it; selecting it
            ' changes the combo text, which fires cmbLayers_TextChanged and clears the reference
            ' layer before updateBack runs here.
            cmbLay.Items.Add(FilePath)
            Dim index As Integer = cmbLay.Items.Count - 1

            'autoselect recently added item
            cmbLay.SelectedIndex = index

            updateBack()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function inputDialogFilter(ByVal item As Tools.FileItem) As Boolean

        ' The input dialog lists only polyline items.
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function

    'Intended for result dialog
    Private Function filterFunc(ByVal item As Tools.FileItem) As Boolean
        ' The result dialog accepts only file geodatabase or shapefile targets.
        Return (item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Dialog defines file path of result layer
    ''' </summary>
    ''' <param name="sender">"Выходной набор данных" button</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be chosen until an input layer is set.
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim FilePath As String = String.Empty

            Dim fl As New Tools.ValbeLix

            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            fl.SetPath(dialogPath)
            fl.Filter = AddressOf filterFunc

            ' Save returns Nothing when no target is chosen, and FilePath then stays empty.
            Dim fileItem As GeoFileItem = fl.Save

            If Not fileItem Is Nothing Then
                If fileItem.FileType = GeoFileType.FileGDB Then

                    ' Inside a geodatabase the result is the feature path; for a shapefile it is
                    ' the file name.
                    FilePath = fileItem.FullFeatureName

                    App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else

                    FilePath = fileItem.FullFileName()
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)

                End If

                'It is not allowed to paste data into input layer
                If App.PathValidator.IsValidPath(FilePath, App.StringTable.Lookup(1586)) = True Then
                    If App.LayerService.IsLayerFileValid(FilePath) = False Then
                        MsgBox(App.StringTable.Lookup(45431) & FilePath)
                        FilePath = String.Empty
                    End If
                End If

            Else
                FilePath = String.Empty
            End If

            ' BuildResultPath is called even for an empty FilePath; setting txtResult.Text fires
            ' its TextChanged handler, which also calls updateBack.
            Dim outPolyName As String = App.LayerService.BuildResultPath(FilePath)
            txtResult.Text = outPolyName

            'Updates button status for execution
            updateBack()

        Catch ex As Exception
            ' On failure the result text is cleared, so the readiness check then stops at the
            ' missing output.
            MsgBox(ex.Message) : txtResult.Text = String.Empty
        End Try

    End Sub


    ''' <summary>
    ''' "Execute" button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Receive all parameters
    '''          call CYVOVOOutRun
    '''  </remarks>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' The runner is created before validation; if validation fails, it is simply abandoned.
        Dim geoWiz As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))


        'Input layer 
        Dim inFileName As String = cmbLay.Text

        'Input Surface layer
        Dim refFileName As String = cmbRefLay.Text

        'Result layer 
        Dim outFileName As String = txtResult.Text

        Dim outMsg As String = ""

        ' When CheckLayerSelection fails, its message is shown in the shared result dialog and the
        ' wizard closes without running the transfer.
        If Not App.InputValidator.CheckLayerSelection(inFileName, outMsg, refFileName) Then
            With App.AppContext.MainForms.ResultDialog
                .labRes.Text = outMsg
                .StartPosition = FormStartPosition.Manual
                .Left = Me.Left
                .Top = Me.Top
                .Owner = Me.Owner

                Dim DialogResult As DialogResult = .ShowDialog
                Me.Close()
                Me.Dispose()
            End With

            Exit Sub

        End If

        ' updateBack only enables this button after txtTolerance is numeric and above zero, so
        ' this conversion relies on that earlier check.
        Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)

        Dim attributeDict As New Dictionary(Of String, String)
        Dim attFieldsNames As String = String.Empty

        ' The field list comes from column 0 of each grid row; the dictionary only detects
        ' repeats, so the rows A, B, A give "A"+sep+"B"+sep, where sep is a string-table entry.
        For ri As Integer = 0 To pFlexGrid.RowCount - 1

            Dim FieldName As String = pFlexGrid.Rows(ri).Cells(0).Value.ToString()

            If Not attributeDict.ContainsKey(FieldName) Then

                attributeDict.Add(FieldName, App.StringTable.Lookup(11832))

                attFieldsNames = attFieldsNames + FieldName + App.StringTable.Lookup(5274)
            End If
        Next

        ' A return value of 0 is treated as success; any other value as failure.
        Dim res As Integer = geoWiz.TransferPolylineAttributes(inFileName, refFileName, outFileName, tolerance, attFieldsNames)

        If res = 0 Then
            ' On success the output path is stored for later use; on failure the stored result
            ' path is emptied.
            App.ResultStore.SaveResultPath(outFileName)

            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)

        Else
            App.ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)

        End If

        ' The result dialog opens modally at this form's top-left corner with the same owner, and
        ' the wizard closes and disposes itself once the dialog is dismissed.
        With App.AppContext.MainForms.ResultDialog

            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left
            .Top = Me.Top
            .Owner = Me.Owner

            Dim DialogResult As DialogResult = .ShowDialog
            Me.Close()
            Me.Dispose()
        End With
    End Sub
    '..............................................................................


    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Clearing the reference text fires cmbRefLay_TextChanged, which empties the field grid and
    ''' reloads the field picker for the now-blank reference.
    ''' </summary>
    Private Sub cmbLayers_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        Me.cmbRefLay.Text = ""

        updateBack()
    End Sub

    Private Sub cmdSource_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        updateBack()

    End Sub

    ''' <summary>
    ''' The checks run in this order: input non-blank and valid, output non-blank, reference
    ''' non-blank and valid, tolerance numeric and above zero, at least one grid row. The first
    ''' failure sets labMessage and disables cmdFinish; only when every check passes is the message
    ''' cleared and the button enabled.
    ''' </summary>
    Private Sub updateBack()
        'check legality of the selection
        Dim inFileName As String = cmbLay.Text

        Dim outFileName As String
        Dim inRefFileName As String

        If Strings.Trim(inFileName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(51866)
            cmdFinish.Enabled = False

            Exit Sub
        Else
            If Not App.PathValidator.IsValidPath(inFileName, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(51913)
                cmdFinish.Enabled = False

                Exit Sub
            Else
                ' The units label follows the input layer's spatial reference and is refreshed
                ' every time the input passes validation, before the later checks.
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inFileName)
            End If
        End If

        outFileName = txtResult.Text
        If Strings.Trim(outFileName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False

            Exit Sub
        End If

        inRefFileName = cmbRefLay.Text
        If Strings.Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(51974)
            cmdFinish.Enabled = False

            Exit Sub
        Else
            If Not App.PathValidator.IsValidPath(inRefFileName, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(52027)
                cmdFinish.Enabled = False

                Exit Sub
            End If
        End If

        'Search nearest metrics

        If IsNumeric(Strings.Trim(txtTolerance.Text)) Then
            ' For example "0" or "-2" fail here and "abc" fails IsNumeric above; both cases show
            ' the same message.
            Dim searchTolerance As Double = Convert.ToDouble(Strings.Trim(txtTolerance.Text))
            If searchTolerance <= 0 Then
                labMessage.Text = App.StringTable.Lookup(47655)
                cmdFinish.Enabled = False

                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(47655)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The grid must hold at least one field to transfer.
        Dim attRowCount As Integer = Me.pFlexGrid.Rows.Count

        If attRowCount <= 0 Then
            labMessage.Text = App.StringTable.Lookup(52171)
            cmdFinish.Enabled = False

            Exit Sub
        End If

        labMessage.Text = ""

        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' This mirrors cmdInputLayer_Click but filters for polygons, and it shares the same remembered
    ''' input folder setting.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdRefLayer.Click
        'OpenFileDialog
        Try
            Dim fileItem As GeoFileItem = Nothing
            Dim fl As New Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            fl.SetPath(dialogPath)
            fl.Filter = AddressOf inputSurfaceDialogFilter
            Dim res As DialogResult = fl.ShowDialog
            fileItem = fl.GeoFileItem

            If fileItem Is Nothing Then
                Exit Sub
            End If

            Dim FilePath As String = fileItem.FullFeatureName

            If fileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName

            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)

            End If

            ' Selecting the new entry changes the reference text, which clears the field grid and
            ' reloads the field picker.
            cmbRefLay.Items.Add(FilePath)
            Dim index As Integer = cmbRefLay.Items.Count - 1

            'autoselect recently added item
            cmbRefLay.SelectedIndex = index

            updateBack()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function inputSurfaceDialogFilter(ByVal item As Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged

        ' Grid rows name fields of the previous reference layer, so they are dropped before the
        ' picker is refilled.
        Me.pFlexGrid.Rows.Clear()
        fillDisFieldsCB()
        updateBack()
    End Sub

    Private Sub fillDisFieldsCB()
        ' The picker is emptied first, so it stays empty when the reference is blank or has no
        ' readable fields.
        Me.cmbDisFields.Items.Clear()

        Dim txt As String = Me.cmbRefLay.Text

        If txt.Length = 0 Then
            Return
        End If

        ' Field names are read from the reference layer; Nothing means no list is available.
        Dim fieldsNames As List(Of String) = App.FieldService.GetFieldNamesList(txt, App.StringTable.Lookup(8148), False)

        If fieldsNames Is Nothing Then
            Return
        End If

        'Filling in combo box with field names
        For Each striItem As String In fieldsNames
            Me.cmbDisFields.Items.Add(striItem)
        Next

    End Sub

    Private Sub cmbDisFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        Dim refInFileName As String = cmbRefLay.Text
        ' Nothing is done without a reference layer or a selected field, for example after the
        ' picker text is cleared below.
        If refInFileName.Length = 0 OrElse cmbDisFields.SelectedIndex = -1 Then
            Return
        End If

        Dim selectedFieldName As String = cmbDisFields.Text

        Dim rc As Integer = pFlexGrid.Rows.Count

        Dim fieldIndex As Integer = 0
        Dim fieldType As Integer = 0
        ' A row is added only when the returned message differs from that string-table entry.
        Dim msg As String = App.FieldService.GetFieldTypeName(refInFileName, selectedFieldName, fieldIndex, fieldType)

        If msg <> App.StringTable.Lookup(8244) Then 'message in case of duplicating
            ' rc was taken before this Add, so it equals the new row's index, and column 0 of that
            ' row gets the field name.
            Dim rowIndex As Integer = pFlexGrid.Rows.Add()

            'adding in list the paired field name only
            pFlexGrid(0, rc).Value = selectedFieldName

        End If

        ' Clearing the picker text leaves it ready for the next choice.
        cmbDisFields.Text = String.Empty

        'Updates button status for execution
        updateBack()

    End Sub


    Private Sub txtTolerance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        'Select Sender's object type "TextBox" for finding the name "txtTolerance"
        Dim txt As TextBox = CType(sender, TextBox)
        Dim KeyAscii As Char = e.KeyChar
        ' FilterKeyChar decides whether the keystroke is kept; Handled = True drops the character
        ' from the box.
        e.Handled = App.NativeMethods.FilterKeyChar(txt, KeyAscii, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        'Updates button status for execution
        updateBack()
    End Sub


    ''' <summary>
    ''' Removing a field row can leave the grid empty, so readiness is checked again.
    ''' </summary>
    Private Sub pFlexGrid_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles pFlexGrid.RowsRemoved

        'Updates button status for execution
        updateBack()
    End Sub

End Class
