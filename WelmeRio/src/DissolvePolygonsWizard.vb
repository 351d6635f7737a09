' A Windows Forms wizard that collects a polygon source layer, an output path, an ordered list of
' grouping fields and a per-field statistic, then passes them to helper.DissolvePolygons and
' reports the outcome in the shared result dialog. The constructor loads the help page and fills
' the layer combo. Changing the layer text rebuilds the field combo, clears the chosen grouping
' list and refills the grid with one row per field and a default statistic. A click in the grid's
' second column opens lstOptions over that cell and saves the cell in pRow/pCol, so the list's
' click can write the choice back to it. finishEnabling runs after most edits and is the only code
' that enables cmdFinish.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports GeoCore
Imports GeoCore.Tools

Imports App

Public Class DissolvePolygonsWizard

    Dim mPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\HELP\HTML\ru\"
    Dim isHelpInModuleInit As Boolean = False
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers. The constructor fills the list with
    ''' Polygon alone and must do so before fillLayersCombo reads it.
    ''' </summary>
    Private mGeoLayers As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' The grid cell last clicked, as column and row. pFlexGrid_CellClick sets it, and the list
    ''' click handlers read it to know which cell receives the chosen value.
    ''' </summary>
    Private pRow, pCol As Integer

    Public Sub New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim url As String = "file:///" + mPath + "dissolve.htm"
        helpBrowser.Navigate(url)

        mGeoLayers = New List(Of GeoCore.GeoType)
        mGeoLayers.Add(GeoType.Polygon)
        labMessage.Text = ""

        fillLayersCombo()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            ' The picker's Filter is isPolygon, so only items whose GeoItem has polygon geometry
            ' can be chosen as input.
            Dim dlg As New GeoCore.Tools.ValbeLix()

            Dim defPath As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(defPath)
            dlg.Filter = AddressOf isPolygon
            dlg.ShowDialog()

            Dim GeoFile As GeoFileItem = dlg.GeoFileItem
            ' A Nothing item means nothing was picked, so the combo and the remembered path stay
            ' unchanged.
            If GeoFile Is Nothing Then
                Return
            End If
            Dim finalName As String = GeoFile.FullFeatureName

            ' The next starting path is the package file itself for GeoPackage, whose layers live
            ' inside it. For other types it is the containing folder, so "D:\data\roads.shp" is
            ' remembered as "D:\data".
            If GeoFile.FileType = GeoFileType.GeoPackage Then
                AppGlobals.Settings.inputDialogPath = GeoFile.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(GeoFile.FullFileName)
            End If

            ' Selecting the newly appended entry changes cmbLay's text. That raises TextChanged,
            ' which rebuilds the fields and re-runs finishEnabling. An entry already in the list
            ' is still appended again.
            cmbLay.Items.Add(finalName)
            Dim uitems As Integer = cmbLay.Items.Count
            cmbLay.SelectedIndex = uitems - 1
            Return

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return
    End Sub

    Private Function isPolygon(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    Private Function is2D(item As FileItem) As Boolean
        ' Accepts only GeoPackage or Shapefile items. The save dialog in cmdResult_Click uses it
        ' as its filter.
        Return ((item.GeoItem.FileType = GeoFileType.GeoPackage) Or (item.GeoItem.FileType = GeoFileType.Shapefile))
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            Dim finalName As String = ""
            Dim isLayerExists As Boolean
            Dim isControlPassed As Boolean
            ' Result control

            If cmbLay.Text = String.Empty Then
                ' An output target cannot be picked until an input layer is entered.
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim defPath As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(defPath)
            dlg.Filter = AddressOf is2D

            ' Save returns Nothing when no target is chosen. finalName then stays empty and is
            ' still passed to BuildResultPath below.
            Dim gf As GeoFileItem = dlg.Save()

            If (Not gf Is Nothing) Then
                If gf.FileType = GeoFileType.GeoPackage Then
                    ' GeoPackage output is addressed as file plus layer, e.g.
                    ' "D:\out.gpkg\parts".
                    finalName = gf.FullFileName + AppGlobals.LayerSign + gf.LayerName
                    AppGlobals.Settings.outputDialogPath = gf.FullFileName
                Else
                    finalName = gf.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(gf.FullFileName)
                End If

                ' When the path check passes, the target goes through a second check by
                ' LayerService.IsLayerFileValid. If that check fails, the user is told and
                ' finalName is cleared.
                isLayerExists = PathValidator.IsValidPath(finalName, StringTable.Lookup(1586))
                If isLayerExists Then
                    isControlPassed = LayerService.IsLayerFileValid(finalName)
                    If Not isControlPassed Then
                        MsgBox(StringTable.Lookup(45431) & finalName)
                        finalName = String.Empty
                    End If
                End If
            Else
                finalName = String.Empty
            End If

            Dim layName = LayerService.BuildResultPath(finalName)
            ' Setting txtResult raises TextChanged, which already calls finishEnabling. The
            ' explicit call after it repeats the same checks.
            txtResult.Text = layName
            finishEnabling()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' On any error the output box is cleared, so no stale target stays in it.
            txtResult.Text = String.Empty
        End Try

        Return
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' The helper object created here performs the dissolve further down in this handler.
        Dim helper As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim geoName As String = cmbLay.Text
        Dim poLayName As String = txtResult.Text
        Dim useField As String = ""
        ' CheckLayerSelection returns False when the source layer is not acceptable. It also fills
        ' useField with the message that is then shown in the result dialog.
        Dim isSourceLayerExists As Boolean = InputValidator.CheckLayerSelection(geoName, useField, "")


        If Not isSourceLayerExists Then

            ' Сообщение должна отдавать компонента
            App.AppContext.MainForms.ResultDialog.labRes.Text = useField

            ' The result dialog opens at the wizard's top-left corner and is owned by the wizard's
            ' owner. After it closes, the wizard closes and disposes itself.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()

            ' Jumps past the dissolve and the second result dialog, so nothing is run for a
            ' rejected layer.
            GoTo exitDissolve
        End If

        ' Grouping fields keep lst2's order. For example, items "REGION" and "TYPE" give
        ' "REGION,TYPE," with a trailing comma.
        Dim lstItemsCount As Integer = Me.lst2.Items.Count - 1
        Dim fieldQueue As New List(Of String)
        Dim dissolveFields As String = String.Empty
        Dim i As Integer = 0
        While i <= lstItemsCount
            fieldQueue.Add(lst2.Items(i).ToString)
            dissolveFields += lst2.Items(i).ToString + ","
            i += 1
        End While

        ' The statistics string lists name and statistic pairs for rows with a non-empty
        ' statistic. The dictionary keeps only the first row for a repeated name. For example,
        ' rows (AREA, X) and (NAME, Y) give "AREA,X,NAME,Y,".
        Dim statDiss As New Dictionary(Of String, String)
        Dim statDissolve As String = String.Empty

        Dim fName, stat As String
        Dim control As Boolean
        i = 0
        While i <= Me.pFlexGrid.RowCount - 1

            fName = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString()
            stat = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString()

            ' Len returns 0 for an empty string, so rows with a blank statistic cell are left out.
            control = (Len(stat) <> 0)
            If control Then
                If Not statDiss.ContainsKey(fName) Then
                    statDiss.Add(fName, stat)
                    statDissolve += fName + "," + stat + ","
                End If
            End If

            i += 1

        End While

        Dim multiDissolve = chkMulti.Checked
        Dim res = helper.DissolvePolygons(geoName, poLayName, dissolveFields, statDissolve, multiDissolve)
        ' A return of 0 counts as success and stores the output path in ResultStore. Any other
        ' value clears ResultStore.ResultPath and selects a different message.
        If res = 0 Then
            ResultStore.SaveResultPath(poLayName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

exitDissolve:
        Return

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
        Return
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub


    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        fillFieldsCombo()
        finishEnabling()
    End Sub



    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        finishEnabling()
    End Sub


    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try

            ' Clicks on the column header have row index -1 and are ignored.
            If e.RowIndex = -1 Then Return

            pCol = e.ColumnIndex
            pRow = e.RowIndex

            ' The cell's current text is kept so that the popup can preselect it.
            Dim flVal As String = pFlexGrid.Item(pCol, pRow).Value.ToString

            ' Both popups are hidden first, so at most the one opened by this click stays visible.
            lstOptions.Visible = False
            lstFields.Visible = False

            If pRow > -1 Then
                lstOptions.Visible = False
                ' Only the statistic column opens the popup. A click in the field-name column just
                ' hides the lists.
                If pCol = 1 Then
                    Dim rect As Rectangle = Me.pFlexGrid.GetCellDisplayRectangle(pCol, pRow, True)
                    Dim fieldName As String = Me.pFlexGrid.Rows(pRow).Cells(0).Value.ToString

                    ' The field type decides which option array to use. A type matching neither
                    ' lookup string leaves lstOptions with whatever DataSource it had before.
                    Dim fieldType = FieldService.GetFieldTypeName(cmbLay.Text, fieldName, 0, 0)

                    ' The cell rectangle is relative to the grid. Adding the grid's Left and Top
                    ' converts it to the coordinates of the grid's parent, so the list can be
                    ' placed over the cell.
                    Dim lengLeft As Integer = Me.pFlexGrid.Left + rect.Left
                    Dim topRight As Integer = Me.pFlexGrid.Top + rect.Top
                    Dim widt As Integer = Me.pFlexGrid.Item(pCol, pRow).Size.Width

                    Dim comboNumer As String() = {StringTable.Lookup(52241), StringTable.Lookup(52252)}
                    Dim comboText As String() = {StringTable.Lookup(52234), StringTable.Lookup(53673), StringTable.Lookup(53688)}

                    If (fieldType = StringTable.Lookup(8183)) Then
                        lstOptions.DataSource = comboText
                    ElseIf (fieldType = StringTable.Lookup(8170)) Then
                        lstOptions.DataSource = comboNumer
                    End If

                    ' Each item gets 15 pixels, capped at 80 above five items, and the result is
                    ' then scaled. For example, three text options give 45 × DefaultScale.
                    Dim hei As Integer
                    If (lstOptions.Items.Count > 5) Then
                        hei = 80
                    Else
                        hei = CInt(lstOptions.Items.Count * 15)
                    End If

                    lstOptions.Location = New Point(lengLeft, topRight)
                    lstOptions.Width = widt
                    lstOptions.Height = CInt(hei * ProductConstants.DefaultScale)
                    lstOptions.SelectedItem = flVal
                    lstOptions.Visible = True

                End If

            End If

        Catch
            ' Any exception, such as a cell with no value, ends the handler without showing a
            ' popup.
            Return
        End Try

        Return
    End Sub

    Private Sub lstOptions_Click(sender As Object, e As EventArgs) Handles lstOptions.Click
        ' Writes into the cell saved by the last CellClick. The grid, not the list, holds the
        ' choice that cmdFinish_Click reads.
        Me.pFlexGrid.Item(pCol, pRow).Value = Me.lstOptions.Text
        Me.lstOptions.Visible = False
        finishEnabling()
    End Sub

    Private Sub lstFields_Click(sender As Object, e As EventArgs) Handles lstFields.Click
        ' Follows the same write-back pattern as lstOptions_Click, using the cell saved in
        ' pRow/pCol.
        Me.pFlexGrid.Item(pCol, pRow).Value = Me.lstFields.Text
        Me.lstFields.Visible = False
        finishEnabling()
    End Sub

    ''' <summary>
    ''' The checks run in order, and the first failure sets its message and disables Finish. For
    ''' example, a blank input is reported even when the output is also blank.
    ''' </summary>
    Private Sub finishEnabling()
        Dim geoLayerName As String = cmbLay.Text
        If (Trim(geoLayerName).Length = 0) Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If

        ' Uses the same PathValidator check and lookup string as the output check in
        ' cmdResult_Click.
        If (Not PathValidator.IsValidPath(geoLayerName, StringTable.Lookup(1586))) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False

            Return
        End If

        Dim tableLayerName As String = txtResult.Text
        If (Trim(tableLayerName).Length = 0) Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False

            Return
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

        Return
    End Sub

    Private Sub lst2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtSearch_Change(sender As Object, e As EventArgs)
        finishEnabling()
    End Sub

    Private Sub lst2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst2.SelectedIndexChanged
        ' The three list buttons are enabled only while lst2 has a selection. When the list is
        ' empty, only cmd1 is switched off here.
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
        End If

    End Sub


    Private Sub cmd1_Click_1(sender As Object, e As EventArgs) Handles cmd1.Click
        ' Walks backward because RemoveAt shifts later items down. Going forward with items 1 and
        ' 2 selected, removing item 1 would move item 2 into index 1, and the loop would then skip
        ' it.
        For i As Integer = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) Then
                lst2.Items.RemoveAt(i)
            End If
        Next

        finishEnabling()
    End Sub

    Private Sub cmd3_Click(sender As Object, e As EventArgs) Handles cmd3.Click
        ' Moves the selected item up one place by removing it, reinserting it one index lower and
        ' reselecting it. The first item cannot move up. With several items selected,
        ' SelectedIndex gives the lowest one.
        If lst2.SelectedIndex > 0 Then
            Dim str As String = lst2.SelectedItem.ToString
            Dim i As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(i)
            lst2.Items.Insert(i - 1, str)
            lst2.SelectedIndex = i - 1
        End If
    End Sub

    Private Sub cmd4_Click(sender As Object, e As EventArgs) Handles cmd4.Click
        ' Moves the selected item down one place. The last item is excluded because it has nowhere
        ' to go.
        If lst2.SelectedIndex >= 0 And lst2.SelectedIndex < (lst2.Items.Count - 1) Then
            Dim str As String = lst2.SelectedItem.ToString
            Dim i As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(i)
            lst2.Items.Insert(i + 1, str)
            lst2.SelectedIndex = i + 1
        End If
    End Sub


    Private Sub fillLayersCombo()
        Dim list As New Collection
        Try

            ' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to
            ' Count. A Nothing or empty result leaves the combo empty.
            list = LayerService.LoadLayers(mGeoLayers)
            If list Is Nothing Then Return
            If list.Count = 0 Then Return

            Dim count As Integer = list.Count
            For i As Integer = 1 To count
                Dim j = Me.cmbLay.Items.Add(list(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub fillFieldsCombo()
        Dim geoName As String = cmbLay.Text

        ' Empty text returns before any clearing, so the previous fields, grid rows and grouping
        ' list remain.
        If geoName.Length = 0 Then Return

        Dim geoFields As List(Of String) = FieldService.GetFieldNamesList(geoName, StringTable.Lookup(8196), False)
        If geoFields Is Nothing Then Return

        ' Clearing lst2 discards the chosen grouping fields whenever the input layer text changes.
        cmbDisFields.Items.Clear()
        lst2.Items.Clear()

        For Each geoField As String In geoFields
            cmbDisFields.Items.Add(geoField)
        Next

        With Me.pFlexGrid

            ' Grid row i mirrors cmbDisFields item i, with the field name in column 0 and the
            ' statistic in column 1.
            .RowCount = Me.cmbDisFields.Items.Count()
            Dim rY As Double = If(.RowCount > 0, Me.pFlexGrid.Rows(0).Height, 0)
            Dim row As Integer
            Dim fieldType As String
            Dim fieldName As String

            For row = 0 To .RowCount - 1
                fieldName = Me.cmbDisFields.Items(row).ToString()
                .Rows(row).Cells(0).Value = fieldName
                ' Set default dissolve type. Text or numeric.
                fieldType = FieldService.GetFieldTypeName(cmbLay.Text, fieldName, 0, 0)

                ' Only a type equal to Lookup(8183) gets Lookup(52234). Every other type, whether
                ' matched or not, gets Lookup(52241), which is the first entry of comboNumer in
                ' the cell popup.
                If fieldType = StringTable.Lookup(8170) Then
                    .Rows(row).Cells(1).Value = StringTable.Lookup(52241)
                ElseIf fieldType = StringTable.Lookup(8183) Then
                    .Rows(row).Cells(1).Value = StringTable.Lookup(52234)
                Else
                    .Rows(row).Cells(1).Value = StringTable.Lookup(52241)
                End If
                rY = rY + .Rows(row).Height
            Next
        End With

    End Sub

    Private Sub cmbDisFields_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim box As TextBox = sender
        Dim keyChar As Char = e.KeyChar
        ' A True result from FilterKeyChar marks the key as handled, which suppresses it.
        e.Handled = NativeMethods.FilterKeyChar(box, keyChar, False)
    End Sub

    Private Sub cmbDisFields_TextChanged(sender As Object, e As EventArgs)
        finishEnabling()
    End Sub

    Private Sub cmbDisFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' Index -1, as after the combo text is cleared, is ignored.
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        ' Each pick is appended to lst2 and the combo is cleared, so the same field can be added
        ' more than once.
        Me.lst2.Items.Add(Me.cmbDisFields.Text)
        Me.cmbDisFields.Text = ""
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellContentClick

    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click

    End Sub

End Class
