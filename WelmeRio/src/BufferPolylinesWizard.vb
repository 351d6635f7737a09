' Collects the settings for buffering a polyline layer and passes them to
' CYVOVOOutRun.BufferPolylines. Input layers come from LoadLayers when the form is built, or from
' the ValbeLix dialog. Picking a layer refills the field combos and the per-field grid through
' fillfields. Every change to the input, output, distance or field calls verLay, which sets
' labMessage and enables cmdFinish only when every check passes. cmdFinish_Click reads the
' controls, turns lst2 and pFlexGrid into delimited strings, runs the buffer, records the output
' path on success and shows the shared result dialog before closing.
Imports AlneRix

Public Class BufferPolylinesWizard
    ''' <summary>
    ''' This field initializer runs before the body of Sub New, so the help path built there can
    ''' already use it.
    ''' </summary>
    Dim enDirectoryPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Holds the geometry types passed to LoadLayers. Sub New fills it with Polyline only, before
    ''' fillLayers reads it.
    ''' </summary>
    Private cnfType As List(Of GeoCore.GeoType)
    Private bHandlersInit As Boolean = False
    ''' <summary>
    ''' ColumnIndex and RowIndex hold the grid cell last clicked. lstOptions_Click and
    ''' lstFields_Click write their text back into that cell, so pFlexGrid_CellClick must set both
    ''' before a list is used.
    ''' </summary>
    Private ColumnIndex As Integer
    Private RowIndex As Integer

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' help set
        Dim myHelpFile As String

        myHelpFile = App.StringTable.Lookup(26263) & enDirectoryPath & App.StringTable.Lookup(100416)

        helpBrowser.Navigate(myHelpFile)

        ' cnfType must be filled before fillLayers runs below, because fillLayers passes it
        ' straight to LoadLayers.
        cnfType = New List(Of GeoCore.GeoType)
        cnfType.Add(GeoCore.GeoType.Polyline)

        labMessage.Text = ""
        fillLayers()
    End Sub

    ''' <summary>
    ''' Opens ValbeLix with Filter, so only polyline items can be picked, starting at the last input
    ''' folder remembered in settings.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim frm As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim sPath As String = App.AppGlobals.Settings.inputDialogPath

            frm.SetPath(sPath)
            frm.Filter = AddressOf Filter
            Dim myRes = frm.ShowDialog()
            Dim Result As GeoCore.GeoFileItem = frm.GeoFileItem

            ' A Nothing result means no item was chosen, and the combo is left as it was.
            If Result Is Nothing Then
                Exit Sub
            End If

            Dim name As String = Result.FullFeatureName

            ' For a FileGDB item the remembered path is the geodatabase itself rather than its
            ' parent folder, so the next dialog reopens inside it.
            If Result.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = Result.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(Result.FullFileName)
            End If

            ' Add file at combobox
            Me.cmbLay.Items.Add(name)
            Dim ind As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = ind
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Predicate given to ValbeLix for the input dialog; it accepts an item only when its geometry
    ''' is Polyline.
    ''' </summary>
    Private Function Filter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    ''' <summary>
    ''' Predicate given to ValbeLix for the save dialog; it accepts items whose FileType is FileGDB.
    ''' </summary>
    Private Function OutputFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim frm As GeoCore.Tools.ValbeLix
            Dim sPath As String
            Dim Result As GeoCore.GeoFileItem
            Dim Name As String
            Dim isDirectory As Boolean
            Dim isName As Boolean

            ' An output can only be chosen after an input layer; otherwise a message is shown and
            ' nothing changes.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), vbOKOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            frm = New GeoCore.Tools.ValbeLix
            sPath = App.AppGlobals.Settings.outputDialogPath

            frm.SetPath(sPath)
            frm.Filter = AddressOf OutputFilter
            ' Save returns Nothing when no target is chosen, which leads to the empty-name branch
            ' below.
            Result = frm.Save()

            If Not Result Is Nothing Then
                If Result.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Inside a geodatabase the output name is the geodatabase path and the layer
                    ' name joined by a separator string. The folder remembered for the next dialog
                    ' is the geodatabase path.
                    Name = Result.FullFileName & App.StringTable.Lookup(5310) & Result.LayerName
                    App.AppGlobals.Settings.outputDialogPath = Result.FullFileName
                Else
                    Name = Result.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(Result.FullFileName)
                End If

                ' The layer-file check runs only when the name passes IsValidPath. A name that
                ' fails it is replaced by an empty string, with a message.
                isDirectory = App.PathValidator.IsValidPath(Name, App.StringTable.Lookup(1586))
                If isDirectory Then
                    isName = App.LayerService.IsLayerFileValid(Name)
                    If Not isName Then
                        MsgBox(App.StringTable.Lookup(45431) & Name)
                        Name = String.Empty
                    End If
                End If
            Else
                Name = String.Empty
            End If

            ' BuildResultPath also receives the empty name when nothing valid was chosen. Setting
            ' txtResult.Text already fires txtResult_TextChanged, and verLay is then called once
            ' more.
            Dim sExt As String = App.LayerService.BuildResultPath(Name)
            Me.txtResult.Text = sExt

            verLay()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output box after an error also makes verLay disable Finish through
            ' txtResult_TextChanged.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Any runtime error in this handler jumps to the footer, which shows the message and leaves
    ''' the wizard open, because Close is never reached.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        '<EhHeader>
        On Error GoTo cmdFinish_Click_Error
        '</EhHeader>

        Dim runApp As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim sInput, sOutput As String
        Dim errorText As String

        sInput = Me.cmbLay.Text
        sOutput = Me.txtResult.Text
        errorText = ""

        ' On failure, errorText receives the message, which is shown in the result dialog before the
        ' wizard closes.
        If Not App.InputValidator.CheckLayerSelection(sInput, errorText, "") Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = errorText
            With App.AppContext.MainForms.ResultDialog
                .StartPosition = FormStartPosition.Manual
                .Left = Me.Left
                .Top = Me.Top
                .Owner = Me.Owner
                Dim myRes = .ShowDialog()
            End With

            ' The wizard is closed and disposed after the dialog is dismissed, so no buffer runs
            ' on a failed selection check.
            Me.Close()
            Me.Dispose()

            Exit Sub
        End If

        ' A blank or non-numeric distance stays 0, so a field-driven buffer is sent distance 0
        ' together with the field name. A numeric string such as "12.5" is converted implicitly to
        ' 12.5.
        Dim dBufferDistance As Double = 0
        If IsNumeric(Me.txtBufferDistance.Text) Then
            dBufferDistance = Me.txtBufferDistance.Text
        End If
        Dim BufferDistanceField As String
        BufferDistanceField = Trim(Me.cmbFields.Text)
        Dim BufferStyle As String
        ' opFlat chooses one of two style strings; any other option state sends the second.
        If Me.opFlat.Checked = True Then
            BufferStyle = App.StringTable.Lookup(100396)
        Else
            BufferStyle = App.StringTable.Lookup(100405)
        End If
        Dim SidesStyle As String
        ' The third side string is the default whenever neither opSide0 nor opSide1 is checked.
        If Me.opSide0.Checked = True Then
            SidesStyle = App.StringTable.Lookup(78763)
        ElseIf Me.opSide1.Checked = True Then
            SidesStyle = App.StringTable.Lookup(78739)
        Else
            SidesStyle = App.StringTable.Lookup(78713)
        End If

        Dim Dissolve As Boolean
        Dissolve = chkDissolve.Checked

        Dim i As Integer

        Dim cnfFields As New List(Of String)
        Dim strFields As String = String.Empty

        ' The lst2 entries are joined in their current order, each followed by the separator, so
        ' the string ends with one. For entries A and B it is A, separator, B, separator. cmd3 and
        ' cmd4 change this order.
        For i = 0 To Me.lst2.Items.Count - 1
            cnfFields.Add(Me.lst2.Items(i).ToString)
            strFields &= Me.lst2.Items(i).ToString & App.StringTable.Lookup(5274)
        Next

        With Me.pFlexGrid

            Dim cnfVectoFields As New Dictionary(Of String, String)
            Dim cnfVectoFieldsString As String = String.Empty
            Dim key, value As String

            ' Each grid row gives a field name from column 0 and a value from column 1. Rows with
            ' an empty value are skipped, and a repeated name keeps only its first value. Each
            ' pair is written as name, inner separator, value, outer separator.
            For i = 0 To .RowCount - 1
                key = .Rows(i).Cells(0).Value.ToString
                value = .Rows(i).Cells(1).Value.ToString
                If Len(value) Then
                    If Not cnfVectoFields.ContainsKey(key) Then
                        cnfVectoFields.Add(key, value)
                        cnfVectoFieldsString &= key & App.StringTable.Lookup(7802) & value & App.StringTable.Lookup(5274)
                    End If
                End If
            Next

            Dim bTreatShapesAsMultishapes As Boolean = Me.chkMulti.Checked
            Dim result As Integer = runApp.BufferPolylines(sInput, sOutput, SidesStyle, BufferStyle, dBufferDistance, BufferDistanceField, Dissolve, _
                                         strFields, cnfVectoFieldsString, bTreatShapesAsMultishapes)
            ' A return of 0 counts as success and saves sOutput as the result path. Any other
            ' value clears ResultPath and shows the failure text instead.
            If result = 0 Then
                App.ResultStore.SaveResultPath(sOutput)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If

            ' The shared result dialog opens at the wizard's position and takes the wizard's
            ' owner, so it appears where the wizard stood before the wizard closes.
            With App.AppContext.MainForms.ResultDialog
                .StartPosition = FormStartPosition.Manual
                .Left = Me.Left
                .Top = Me.Top
                .Owner = Me.Owner
                Dim myRes = .ShowDialog()
            End With


        End With

        Me.Close()
        Me.Dispose()
        Exit Sub
        '<EhFooter>
cmdFinish_Click_Error:

        ' The message is shown only when Err holds a nonzero error number.
        If (Err.Number) Then
            MsgBox(Err.Description, vbOKOnly + vbExclamation + vbApplicationModal, "Error in cmdFinish_Click")
        End If
        '</EhFooter>
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing or selecting a layer rebuilds the field lists before revalidating, so verLay sees the
    ''' new layer's fields.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        fillfields()
        verLay()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        verLay()
    End Sub

    ''' <summary>
    ''' Clicks on the header row (-1) are ignored. Only column 1 opens lstOptions, placed over the
    ''' clicked cell by adding the cell rectangle to the grid's position.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try

            If e.RowIndex = -1 Then
                Exit Sub
            End If

            Me.ColumnIndex = e.ColumnIndex
            Me.RowIndex = e.RowIndex
            Dim strValue As String = pFlexGrid(Me.ColumnIndex, Me.RowIndex).Value.ToString

            lstOptions.Visible = False
            lstFields.Visible = False

            If Me.RowIndex > -1 Then
                lstOptions.Visible = False
                If Me.ColumnIndex = 1 Then

                    Dim r As Rectangle = pFlexGrid.GetCellDisplayRectangle(Me.ColumnIndex, Me.RowIndex, True)

                    Dim NameField As String
                    NameField = pFlexGrid(0, Me.RowIndex).Value.ToString

                    Dim sLayer As String = cmbLay.Text
                    Dim sFieldName As String = NameField
                    Dim iFieldLength As Integer = 0
                    Dim iFieldPrecision As Integer = 0
                    Dim sinputFieldtype As String = App.FieldService.GetFieldTypeName(sLayer, sFieldName, iFieldLength, iFieldPrecision)

                    Dim nX As Integer = pFlexGrid.Left + r.Left
                    Dim nY As Integer = pFlexGrid.Top + r.Top
                    Dim nW As Integer = pFlexGrid(Me.ColumnIndex, Me.RowIndex).Size.Width
                    Dim nH As Integer
                    Dim nHcell As Integer

                    Dim arrStringNEW As String() = {App.StringTable.Lookup(52241), App.StringTable.Lookup(52252)}
                    Dim arrStringOLD As String() = {App.StringTable.Lookup(52234), App.StringTable.Lookup(53673), App.StringTable.Lookup(53688)}

                    ' The choices depend on the field's type: one type gets the three-entry array
                    ' and another the two-entry array. Any other type keeps whatever DataSource
                    ' was set before.
                    If sinputFieldtype = App.StringTable.Lookup(8183) Then
                        lstOptions.DataSource = arrStringOLD
                    Else
                        If sinputFieldtype = App.StringTable.Lookup(8170) Then
                            lstOptions.DataSource = arrStringNEW
                        End If
                    End If

                    ' The list is 15 pixels per item up to five items and capped at 80 for more,
                    ' then scaled by DefaultScale. Three items give 45 and two give 30 before
                    ' scaling.
                    If lstOptions.Items.Count > 5 Then
                        nHcell = 80
                    Else
                        nHcell = lstOptions.Items.Count * 15
                    End If

                    lstOptions.Location = New System.Drawing.Point(nX, nY)
                    lstOptions.Width = nW
                    nH = nHcell * App.ProductConstants.DefaultScale
                    lstOptions.Height = nH

                    ' Preselects the cell's current value so the open list shows it.
                    lstOptions.SelectedItem = strValue
                    lstOptions.Visible = True

                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen option into the cell stored by pFlexGrid_CellClick, hides the list and
    ''' revalidates.
    ''' </summary>
    Private Sub lstOptions_Click(sender As Object, e As EventArgs) Handles lstOptions.Click
        Me.pFlexGrid(Me.ColumnIndex, Me.RowIndex).Value = lstOptions.Text
        lstOptions.Visible = False
        verLay()
    End Sub

    ''' <summary>
    ''' Follows the same pattern as lstOptions_Click, using lstFields and the same stored cell.
    ''' </summary>
    Private Sub lstFields_Click(sender As Object, e As EventArgs) Handles lstFields.Click
        Me.pFlexGrid(Me.ColumnIndex, Me.RowIndex).Value = lstFields.Text
        lstFields.Visible = False
        verLay()
    End Sub


    ''' <summary>
    ''' Runs its checks in a fixed order: the input is not blank, the input is a valid path, the
    ''' output is not blank, then distance or field. The first failure sets its message, disables
    ''' Finish and stops.
    ''' </summary>
    Private Sub verLay()
        Dim strLayer As String = cmbLay.Text
        If Trim(strLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not App.PathValidator.IsValidPath(strLayer, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed only once the input layer has passed both checks, so an
        ' invalid layer leaves the old units shown.
        Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(strLayer)

        Dim strResult As String = Me.txtResult.Text
        If Trim(strResult).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' At least one of a distance or a field name is needed.
        If (Me.txtBufferDistance.Text.Length = 0) And (Me.cmbFields.Text.Length = 0) Then
            labMessage.Text = App.StringTable.Lookup(55103)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The field must exist in the layer only when the distance is blank. When both are given,
        ' the field is not checked here.
        If (Me.txtBufferDistance.Text.Length = 0) Then
            If Me.cmbFields.Text.Length > 0 Then
                If Not App.FieldService.CheckFieldExistence(strLayer, Me.cmbFields.Text) Then
                    labMessage.Text = App.StringTable.Lookup(55204)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If
        End If

        'is ok
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub cmbFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFields.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Handles both TextChanged and SelectedIndexChanged, so typing and picking from the list both
    ''' revalidate.
    ''' </summary>
    Private Sub cmbFields_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFields.TextChanged, cmbFields.SelectedIndexChanged
        verLay()
    End Sub

    ''' <summary>
    ''' cmd1, cmd3 and cmd4 are enabled only while an entry in lst2 is selected.
    ''' </summary>
    Private Sub lst2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If lst2.Items.Count > 0 Then
            If lst2.SelectedItems.Count > 0 Then
                Me.cmd1.Enabled = True
                Me.cmd3.Enabled = True
                Me.cmd4.Enabled = True
            Else
                Me.cmd1.Enabled = False
                Me.cmd3.Enabled = False
                Me.cmd4.Enabled = False
            End If
        Else
            Me.cmd1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Removes every selected entry, walking backwards so each removal leaves the indexes still to
    ''' visit unchanged.
    ''' </summary>
    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) = True Then
                lst2.Items.RemoveAt(i)
            End If
        Next
        verLay()

    End Sub

    Private Sub cmd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd3.Click
        ' Index 0 cannot move up, and -1 means nothing is selected. An entry at index 2 is
        ' removed, reinserted at 1 and selected again, so repeated clicks keep moving it.
        If Me.lst2.SelectedIndex > 0 Then
            Dim st As String
            Dim Ind As Integer
            st = Me.lst2.SelectedItem.ToString
            Ind = lst2.SelectedIndex
            lst2.Items.RemoveAt(Ind)
            lst2.Items.Insert(Ind - 1, st)
            lst2.SelectedIndex = Ind - 1
        End If

    End Sub

    Private Sub cmd4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd4.Click
        ' The last item cannot move down; with no selection (-1) nothing moves.
        If Me.lst2.SelectedIndex >= 0 And Me.lst2.SelectedIndex < Me.lst2.Items.Count - 1 Then
            Dim st As String
            Dim Ind As Integer
            st = Me.lst2.SelectedItem.ToString
            Ind = lst2.SelectedIndex
            lst2.Items.RemoveAt(Ind)
            lst2.Items.Insert(Ind + 1, st)
            lst2.SelectedIndex = Ind + 1
        End If
    End Sub

    ''' <summary>
    ''' Adds the layer names returned for cnfType to cmbLay, after any entries already there.
    ''' </summary>
    Private Sub fillLayers()
        Dim coll As New Microsoft.VisualBasic.Collection
        Try
            coll = App.LayerService.LoadLayers(cnfType)

            If Not coll Is Nothing Then
                If coll.Count > 0 Then
                    Dim i As Integer
                    ' A VB Collection is 1-based. Any error leaves the layer list as it was filled
                    ' so far, and is shown in a message box.
                    For i = 1 To coll.Count
                        Dim idx = Me.cmbLay.Items.Add(coll(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A blank layer leaves every field list unchanged.
    ''' </summary>
    Private Sub fillfields()
        Dim strLay As String
        Dim i As Integer
        Dim nVectorFields As Double

        Dim str1, Str2 As String
        Dim coll As List(Of String)

        strLay = Me.cmbLay.Text
        If strLay.Length = 0 Then
            Exit Sub
        End If

        ' Clearing cmbFields.Text fires cmbFields_TextChanged, so verLay runs again with no field
        ' chosen.
        Me.cmbFields.Items.Clear()
        Me.cmbFields.Text = ""

        coll = App.FieldService.GetFieldNamesList(strLay, App.StringTable.Lookup(8183), False)
        ' A Nothing result from either call stops here, so cmbDisFields and the grid keep the
        ' previous layer's rows.
        If coll Is Nothing Then Exit Sub
        For Each str1 In coll
            Me.cmbFields.Items.Add(str1)
        Next

        coll = App.FieldService.GetFieldNamesList(strLay, App.StringTable.Lookup(8196), False)
        If coll Is Nothing Then Exit Sub

        Me.cmbDisFields.Items.Clear()
        For Each str1 In coll
            Dim itm = Me.cmbDisFields.Items.Add(str1)
        Next

        ' The grid gets one row per cmbDisFields entry, with the name in column 0. An empty field
        ' list clears all rows.
        With Me.pFlexGrid
            If Me.cmbDisFields.Items.Count() = 0 Then
                .Rows.Clear()
                Exit Sub
            End If
            .RowCount = Me.cmbDisFields.Items.Count()
            nVectorFields = Me.pFlexGrid.Rows(0).Height
            For i = 0 To .RowCount - 1
                Str2 = Me.cmbDisFields.Items(i).ToString
                .Rows(i).Cells(0).Value = Str2

                Dim FieldType = App.FieldService.GetFieldTypeName(Me.cmbLay.Text, Str2, 0, 0)
                ' The default value in column 1 is the first entry of the array that
                ' pFlexGrid_CellClick offers for that type. Types that match neither check get the
                ' first entry of the two-entry array.
                If FieldType = App.StringTable.Lookup(8170) Then
                    .Rows(i).Cells(1).Value = App.StringTable.Lookup(52241)
                Else
                    If FieldType = App.StringTable.Lookup(8183) Then
                        .Rows(i).Cells(1).Value = App.StringTable.Lookup(52234)
                    Else
                        .Rows(i).Cells(1).Value = App.StringTable.Lookup(52241)
                    End If
                End If
                nVectorFields += .Rows(i).Height
            Next
        End With

    End Sub

    ''' <summary>
    ''' FilterKeyChar decides for each key; setting Handled to True keeps that character out of the
    ''' box.
    ''' </summary>
    Private Sub txtBufferDistance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferDistance.KeyPress
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim c = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, c, False)
    End Sub

    Private Sub txtBufferDistance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBufferDistance.TextChanged
        verLay()
    End Sub

    ''' <summary>
    ''' Each field picked is added to lst2, and the combo text is cleared so the same field can be
    ''' picked again; duplicates are not checked. The guard skips events where no item is selected.
    ''' </summary>
    Private Sub cmbDisFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer
        i = lst2.Items.Add(cmbDisFields.Text)
        cmbDisFields.Text = ""
    End Sub

    ''' <summary>
    ''' panDissolve is shown only while chkDissolve is checked.
    ''' </summary>
    Private Sub chkDissolve_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDissolve.CheckedChanged
        If chkDissolve.Checked = True Then
            panDissolve.Visible = True
        Else
            panDissolve.Visible = False
        End If

    End Sub

End Class
