' Collects a polygon input layer, an output location, a positive buffer distance, a polygon ID
' field, a merge flag and a precision choice, then runs the buffer-without-overlaps operation and
' reports how it went. Every picker and text edit leads into CheckInputs, which enables Finish
' only when all inputs pass its checks in a fixed order. Choosing a layer refills the ID field
' list before that check runs. Finish hands the values to CYVOVOOutRun, records the output path on
' success, and shows the shared result dialog over this form before closing it. Dialog start
' folders are kept in AppGlobals.Settings between runs.
Imports App

Imports GeoCore
Imports GeoCore.Tools

Imports AlneRix

Public Class BufferPolygonsNoOverlapsWizard


    ''' <summary>
    ''' Help page path, built from the workspace directory.
    ''' </summary>
    Private help_file_name As String
    ''' <summary>
    ''' Geometry types that limit which layers LoadLayers offers; the constructor adds only Polygon.
    ''' </summary>
    Private lay_type_list As List(Of GeoType)

   Public Sub New()
        ' Built before InitializeComponent so the path is ready when the help browser is pointed
        ' at it below.
        help_file_name = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
        InitializeComponent()

        Dim s As String = StringTable.Lookup(26263) & help_file_name & StringTable.Lookup(75270)
        helpBrowser.Navigate(s)
        lay_type_list = New List(Of GeoType)
        lay_type_list.Add(GeoType.Polygon)

        labMessage.Text = String.Empty

        cmbPrecision.Items.Clear()
        cmbPrecision.Items.Add(StringTable.Lookup(75333))
        cmbPrecision.Items.Add(StringTable.Lookup(75346))
        cmbPrecision.Items.Add(StringTable.Lookup(75359))
        ' The first of the three options is the default; Finish upper-cases whichever text ends up
        ' chosen.
        cmbPrecision.Text = StringTable.Lookup(75333)

        ' Needs lay_type_list filled first, which is why the list is built above.
        FillLayerComboWithLayerTypeList()
    End Sub


    ''' <summary>
    ''' Browses for a polygon layer, remembers where the user browsed, and appends the layer to the
    ''' combo and selects it; selecting fires cmbLay_TextChanged, which refills the ID fields and
    ''' revalidates.
    ''' </summary>
    Private Sub cmdInputLayer_Click( sender As Object,  e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            Dim geoItem As GeoFileItem

            Dim dlg As New ValbeLix
            Dim file_path As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(file_path)
            dlg.Filter = AddressOf PolDlgFilter
            Dim res = dlg.ShowDialog()
            geoItem = dlg.GeoFileItem
            ' When the dialog yields no item, the combo and settings stay as they were.
            If geoItem Is Nothing Then Return
            layerName = geoItem.FullFeatureName
            ' For a shapefile the full file name becomes the next start path; for other types only
            ' its folder does.
            If geoItem.FileType = GeoFileType.ShapeFile Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If


            ' The name is appended even if already listed, so choosing the same layer twice shows
            ' it twice.
            cmbLay.Items.Add(layerName)
            Dim indx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = indx
            CheckInputs()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the browser list only polygon layers.
    ''' </summary>
    Private Function PolDlgFilter(geoItem As FileItem) As Boolean
        Return geoItem.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Function GetFileFilter(geoItem As FileItem) As Boolean
        ' The save browser lists only shapefiles and folders; Or evaluates both comparisons.
        Return geoItem.GeoItem.FileType = GeoFileType.ShapeFile Or geoItem.GeoItem.FileType = GeoFileType.Folder
    End Function

    ''' <summary>
    ''' Requires an input layer first, then builds the output path from the save browser and puts it
    ''' in txtResult.
    ''' </summary>
    Private Sub cmdResult_Click( sender As Object,  e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), vbOKOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim saveDlg As New ValbeLix
            Dim file_path As String = AppGlobals.Settings.outputDialogPath
            saveDlg.SetPath(file_path)
            saveDlg.Filter = AddressOf GetFileFilter
            Dim geoItem As GeoFileItem = saveDlg.Save

            Dim outShape As String
            If Not geoItem Is Nothing Then
                ' For a file geodatabase the layer name is joined to the database path with a
                ' separator from the string table, and the database itself is remembered as the
                ' next start path.
                If geoItem.FileType = GeoFileType.FileGDB Then
                    outShape = geoItem.FullFileName & StringTable.Lookup(5310) & geoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    outShape = geoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If

                ' Only paths that pass IsValidPath go through IsLayerFileValid; a failure shows a
                ' message and clears the output.
                Dim IsShp As Boolean = PathValidator.IsValidPath(outShape, StringTable.Lookup(1586))
                If IsShp Then
                    Dim res_fi As Boolean = LayerService.IsLayerFileValid(outShape)
                    If Not res_fi Then
                        Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & outShape)
                        outShape = String.Empty
                    End If
                End If
            Else
                ' An empty path here, as when no item is chosen, still goes through
                ' BuildResultPath below.
                outShape = String.Empty
            End If

            Dim ext As String = LayerService.BuildResultPath(outShape)
            ' Setting the text fires txtResult_TextChanged, so validation runs here and again on
            ' the next line.
            txtResult.Text = ext

            CheckInputs()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the box on any error makes CheckInputs disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click( sender As Object,  e As EventArgs) Handles cmdFinish.Click

        Dim EtOut As New CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim input_layer_name As String = cmbLay.Text
        Dim output_layer_path As String = txtResult.Text
        Dim message As String = ""

        ' An invalid layer choice is reported in the result dialog and the wizard closes without
        ' running.
        Dim res_f As Boolean = InputValidator.CheckLayerSelection(input_layer_name, message, "")
        If Not res_f Then
            AppContext.MainForms.ResultDialog.labRes.Text = message
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim pgid As String = cmbPgIDField.Text
        Dim merge As Boolean = chkMerge.Checked
        Dim bufferDist As Double
        ' A non-numeric distance returns with the form still open; CheckInputs keeps Finish
        ' disabled in that case.
        If IsNumeric(txtBufferDist.Text) Then
            bufferDist = Convert.ToDouble(txtBufferDist.Text)
        Else
            Exit Sub
        End If

        Dim precision As String = cmbPrecision.Text.ToUpper()


        Dim bufRes As Integer = EtOut.BufferPolygonsNoOverlaps(input_layer_name, output_layer_path, bufferDist, pgid, merge, precision)

        ' Zero counts as success; any other value clears the stored result path.
        If bufRes = 0 Then
            ResultStore.SaveResultPath(output_layer_path)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If


        ' Places the result dialog at this form's top-left corner and gives it this form's owner,
        ' so it stays tied to that window after the wizard is disposed.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click( sender As Object,  e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged( sender As Object,  e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged( sender As Object,  e As EventArgs) Handles cmbLay.TextChanged
        FillPolygonIdFieldCombo()
        CheckInputs()
    End Sub

    Private Sub txtResult_TextChanged( sender As Object,  e As EventArgs) Handles txtResult.TextChanged
        CheckInputs()
    End Sub

    ''' <summary>
    ''' Checks layer text, layer path, output path, buffer distance and ID field in that order; the
    ''' first failure sets its message, disables Finish and stops. For example, with all else filled
    ''' and distance "0", the distance message shows. The units label refreshes only once the layer
    ''' path passes.
    ''' </summary>
    Private Sub CheckInputs()
        Dim cmbTxt As String = cmbLay.Text
        If Trim(cmbTxt).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim res_fi As Boolean = PathValidator.IsValidPath(cmbTxt, StringTable.Lookup(1586))
        If Not res_fi Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(cmbTxt)

        Dim resTxt As String = txtResult.Text
        If Trim(resTxt).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim bvalue As Double
        If IsNumeric(Trim(txtBufferDist.Text)) Then
            bvalue = Convert.ToDouble(Trim(txtBufferDist.Text))
            ' Zero and negative distances are rejected, so only values above zero pass.
            If bvalue <= 0 Then
                labMessage.Text = StringTable.Lookup(74796)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(74796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Only this last branch ever enables Finish.
        If Trim(cmbPgIDField.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(75209)
            cmdFinish.Enabled = False
        Else
            labMessage.Text = String.Empty
            cmdFinish.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Handles both typed text and picks from the list.
    ''' </summary>
    Private Sub cmbPgIDField_TextChanged( sender As Object,  e As EventArgs) Handles cmbPgIDField.TextChanged, cmbPgIDField.SelectedIndexChanged
        CheckInputs()
    End Sub

    Private Sub cmbBuf_TextChanged( sender As Object,  e As EventArgs)
        CheckInputs()
    End Sub

    ''' <summary>
    ''' Layer load errors show in a message box.
    ''' </summary>
    Private Sub FillLayerComboWithLayerTypeList()
        Dim inLayers As New Collection
        Try
            ' Load errors are shown in a message box; the combo keeps whatever layers were added
            ' before the failure.
            inLayers = LayerService.LoadLayers(lay_type_list)
            If Not inLayers Is Nothing Then

                If inLayers.Count > 0 Then
                    ' The VB Collection is 1-based, hence the loop from 1 to Count.
                    For i As Integer = 1 To inLayers.Count
                        cmbLay.Items.Add(inLayers.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub FillPolygonIdFieldCombo()
        Dim tabName As String = cmbLay.Text
        ' Empty layer text leaves the previous field list in place.
        If tabName.Length = 0 Then Exit Sub
        cmbPgIDField.Items.Clear()
        cmbPgIDField.Text = ""
        ' A Nothing result leaves the field combo empty.
        Dim fildlist As List(Of String) = FieldService.GetFieldNamesList(tabName, StringTable.Lookup(8196), False)
        If fildlist Is Nothing Then Exit Sub
        For Each fld As String In fildlist
            cmbPgIDField.Items.Add(fld)
        Next
    End Sub

    Private Sub chkMerge_CheckedChanged( sender As Object,  e As EventArgs) Handles chkMerge.CheckedChanged

    End Sub

    Private Sub txtBufferDist_KeyPress( sender As Object,  e As KeyPressEventArgs) Handles txtBufferDist.KeyPress
        Dim txtb As TextBox = sender
        Dim Key As Char = e.KeyChar
        ' Setting Handled to True drops the character, so FilterKeyChar's result decides which
        ' keystrokes reach the box.
        e.Handled = NativeMethods.FilterKeyChar(txtb, Key, False)
    End Sub

    Private Sub txtBufferDist_TextChanged( sender As Object,  e As EventArgs) Handles txtBufferDist.TextChanged
        CheckInputs()
    End Sub


End Class
