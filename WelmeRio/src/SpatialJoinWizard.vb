Imports AlneRix.CYVOVOOutRun
Imports GeoCore
Imports App

''' <summary>
''' Wizard to configure a spatial join
''' </summary>
''' <remarks>All data is sent directly to AlneRix to additionally avoid referencing both win and x in opt</remarks>
Public Class SpatialJoinWizard
    Dim m_help As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    Dim m_validTargetlayers As List(Of GeoType)             'List of valid geometry types for the target layer
    Dim m_validsecondlayers As List(Of GeoType)             'List of valid geometry types for the join layer
    Dim m_newJoin As Boolean = False                        'flag if join exists and thus form is being used to update it
    Dim m_col As Integer
    Dim m_row As Integer

    Dim m_SelectedFields As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fp As String = "file://" & m_help & StringTable.Lookup(52275)
        ' The help page is loaded from the workspace directory as a local file URL.
        helpBrowser.Navigate(fp)

        'define valid types for each layer
        m_validTargetlayers = New List(Of GeoType)
        ' These lists only control which open layers fill the combos. The browse filters
        ' FilterByViableRead and FilterByReference test the same four types directly, so changing
        ' a list does not change them.
        m_validTargetlayers.Add(GeoType.Vector)
        m_validTargetlayers.Add(GeoType.Polyline)
        m_validTargetlayers.Add(GeoType.Point)
        m_validTargetlayers.Add(GeoType.Polygon)
        m_validsecondlayers = New List(Of GeoType)
        m_validsecondlayers.Add(GeoType.Vector)
        m_validsecondlayers.Add(GeoType.Polyline)
        m_validsecondlayers.Add(GeoType.Point)
        m_validsecondlayers.Add(GeoType.Polygon)

        ' The designer leaves placeholder text in the label, so it is cleared here.
        labMessage.Text = ""                                'inital message to no message
        m_SelectedFields = String.Empty

        ' The type lists must be filled before these calls, because LoadLayers receives them.
        PopulateGeoCombo()                                  'populate the target and reference layers
        Populate2ndGeoCombo()

    End Sub
    ''' <summary>
    ''' populate available geometry
    ''' </summary>
    ''' <remarks>The list of geotypes to include is defined in the class</remarks>
    Private Sub PopulateGeoCombo()
        Dim layers As New Collection
        Try

            ' The returned collection is indexed from 1. An exception is shown in a message box
            ' and leaves the combo with only the items added before it was thrown.
            layers = LayerService.LoadLayers(m_validTargetlayers)
            If layers IsNot Nothing Then
                Select Case layers.Count
                    Case Is > 0
                        Dim i As Integer = 0
                        For i = 1 To layers.Count
                            cmbLay.Items.Add(layers.Item(i))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This fills the join layer combo from the open layers whose types are in m_validsecondlayers.
    ''' </summary>
    Private Sub Populate2ndGeoCombo()
        Dim layers As New Collection
        Try

            layers = LayerService.LoadLayers(m_validsecondlayers)
            If layers IsNot Nothing Then
                Select Case layers.Count
                    Case Is > 0
                        Dim i As Integer = 0
                        For i = 1 To layers.Count
                            cmbRefLay.Items.Add(layers.Item(i))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#Region "Target Layer"
    ''' <summary>
    ''' File open dialog for the target layer
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dlg As New GeoCore.Tools.ValbeLix                                   ' File open dialog object with a filter for the content
            Dim rvPath As String = AppGlobals.Settings.inputDialogPath                  ' Get the input path for the file dialog from the Settings
            dlg.SetPath(rvPath)                                                         ' set the file dialogs path
            dlg.Filter = AddressOf FilterByViableRead                                   ' set the file dialogs filter
            Dim res As DialogResult = dlg.ShowDialog                                    ' show the file dialog
            Dim fl As GeoFileItem = dlg.GeoFileItem                                     ' get the fileitem from the file dialog
            If fl Is Nothing Then
                Return
            End If
            Dim lnc As String = fl.FullFeatureName                                      'get layer name
            ' A vector layer keeps its own path for the next dialog, and anything else keeps its
            ' folder. The join layer browse reads and writes the same setting.
            If fl.FileType = GeoFileType.FileGDB Then                              ' Set path to layer name or directory
                AppGlobals.Settings.inputDialogPath = fl.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fl.FullFileName)
            End If

            cmbLay.Items.Add(lnc)                                     ' add file to the layer combo
            Dim ln As Integer = cmbLay.Items.Count - 1                                     ' Set the layer combo index to the newly added item
            ' Setting the index changes the combo text and raises cmbLay_TextChanged, which also
            ' empties the join layer. The item is added even if it is already in the list.
            cmbLay.SelectedIndex = ln                                                      ' Set the layer combo index
            Finish_Check()
        Catch ex As Exception
            MsgBox(ex.Message)                                ' generic error message
        End Try

    End Sub
    ''' <summary>
    ''' Dialog filter for the target layer
    ''' </summary>
    ''' <param name="fi">FileItem used in the dialog filter</param>
    Private Function FilterByViableRead(fi As Tools.FileItem) As Boolean
        Return (fi.GeoItem.GeoType = GeoType.Vector Or fi.GeoItem.GeoType = GeoType.Polyline Or fi.GeoItem.GeoType = GeoType.Point Or fi.GeoItem.GeoType = GeoType.Polygon)
    End Function
#End Region
#Region "Output Layer"
    ''' <summary>
    ''' filter for saved files
    ''' </summary>
    ''' <param name="fi">FileItem to be saved</param>
    Private Function FilterByViableSave(fi As Tools.FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoFileType.FileGDB Or fi.GeoItem.FileType = GeoFileType.Folder
    End Function
    ''' <summary>
    ''' Save dialog for the output layer
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try

            ' An output can only be chosen after a target layer is set.
            If cmbLay.Text = String.Empty Then                                         'If the input layer is not selected stop the SpatialJoin command
                Dim msg As MsgBoxResult = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim dlg As New GeoCore.Tools.ValbeLix                                       ' Initialize a DialogBox for File Saving
            Dim rvPath As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(rvPath)

            dlg.Filter = AddressOf FilterByViableSave
            Dim fi As GeoFileItem = dlg.Save                                                ' Set path variables
            Dim ln As String
            If fi IsNot Nothing Then
                ' A vector layer result uses its feature name, and a folder result uses its full
                ' path. The remembered output path follows the same rule.
                If fi.FileType = GeoFileType.FileGDB Then
                    ln = fi.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    ln = fi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
                End If
                Dim a As String = ln
                Dim isln As Boolean = PathValidator.IsValidPath(a, StringTable.Lookup(1586))
                If isln = True Then
                    Dim canWrite As Boolean = LayerService.IsLayerFileValid(ln)

                    ' A path that cannot be written is reported and emptied before the result path
                    ' is built.
                    If canWrite = False Then
                        Dim msg As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & ln)
                        ln = String.Empty
                    End If
                End If
            Else
                ' Cancelling the dialog leaves an empty name, which is still passed to
                ' BuildResultPath.
                ln = String.Empty
            End If
            Dim an As String = LayerService.BuildResultPath(ln)               ' Build the result name

            txtResult.Text = an
            Finish_Check()
        Catch ex As Exception
            Dim msg As MsgBoxResult = MsgBox(ex.Message)                                    ' Generic Error
            txtResult.Text = String.Empty
        End Try

    End Sub
#End Region

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        'setup the Output
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        ' File path vars
        Dim tarlay As String = cmbLay.Text                                                                    ' Set the tarlay variable to equal the tarlay combobox text
        Dim reflay As String = cmbRefLay.Text                                                                 ' Set the reflay variable to equal the reflay combobox text
        Dim output As String = txtResult.Text                                                                 ' Set the output variable to equal the output textbox text
        Dim selMsg As String = ""

        ' If the layer selection is rejected, its message is shown in the shared result dialog and
        ' the form closes without running the join.
        If Not InputValidator.CheckLayerSelection(tarlay, selMsg, reflay) Then
            ' ResultDialog is shared, so its text, position and owner are set again on every use.
            ' It opens at this form's top-left corner.
            App.AppContext.MainForms.ResultDialog.labRes.Text = selMsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim frst As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
        Else
            'tools specific vars
            Dim T As Double = Convert.ToDouble(txtTolerance.Text)
            Dim str As String
            ' opOne starts checked, so the join is one to one unless Many to Many is chosen.
            If opOne.Checked = True Then
                str = StringTable.Lookup(51826)
            Else
                str = StringTable.Lookup(51845)
            End If

            'create the summary listing
            Dim dict As New Dictionary(Of String, String)
            Dim summ As String = String.Empty
            Dim fn As String
            Dim mthd As String

            ' A row with an empty method is skipped. If a field appears more than once, only its
            ' first row counts. For example, rows A/x, B/y, A/z produce entries for A/x and B/y
            ' only.
            For i = 0 To pFlexGrid.RowCount - 1
                fn = pFlexGrid.Rows(i).Cells(0).Value.ToString
                mthd = pFlexGrid.Rows(i).Cells(1).Value.ToString
                If Len(mthd) = 0 Then
                    Continue For
                End If
                If Not dict.ContainsKey(fn) Then
                    dict.Add(fn, mthd)
                    ' Each entry is the field, a separator, the method and a terminator, appended
                    ' in grid order.
                    summ += fn & StringTable.Lookup(7802) & mthd & StringTable.Lookup(5274)
                End If
            Next

            Dim so As Boolean = chkKeepAll.Checked
            Dim sa As Boolean = chkStats.Checked
            ' A return value of 0 is treated as success. Any other value clears the stored result
            ' path and shows the failure text.
            Dim res As Integer = outRun.SpatialJoin(tarlay, reflay, output, str, T, summ, so, sa)

            Select Case res
                Case 0
                    ResultStore.SaveResultPath(output)
                    App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
                Case Else
                    ResultStore.ResultPath = String.Empty
                    App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
            End Select

            ' open modal result form
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim frst As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            ' close this form
            Me.Close()
            Me.Dispose()
        End If

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Hack to add a reaction to tarlay textbox text changing, as the text changed event does not fire correctly
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' Changing the target layer empties the join layer. That raises cmbRefLay_TextChanged,
        ' which clears the summary grid and the field list, so the user has to choose the join
        ' layer again.
        cmbRefLay.Text = ""
        Finish_Check()
    End Sub
    ''' <summary>
    ''' Check if the output text box has been changed
    ''' </summary>
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        Finish_Check()
    End Sub
    ''' <summary>
    ''' Code to check if all field are populated before enabling finish
    ''' </summary>
    Private Sub Finish_Check()
        ' Checks run in a fixed order: target layer, output, join layer, tolerance, then at least
        ' one summary row. The first failure sets the message, disables Finish and stops.
        Dim tarlay As String = cmbLay.Text
        If Trim(tarlay).Length = 0 Then
            labMessage.Text = StringTable.Lookup(51866)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(tarlay, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(51913)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Units are refreshed as soon as the target layer is valid, even when later checks still
        ' fail.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(tarlay)
        Dim output = txtResult.Text
        If Trim(output).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim reflay = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(51974)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(reflay, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(52027)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' A non-numeric and a negative tolerance both get the same message. Zero is accepted.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim T As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If T < 0 Then
                labMessage.Text = StringTable.Lookup(52088)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(52088)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Finish needs at least one row. Rows are only added by picking a summarisable field.
        Dim ct As Integer = pFlexGrid.Rows.Count
        If ct <= 0 Then
            labMessage.Text = "No Summary Fields Specified"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    ''' <summary>
    ''' Populate with layers to use as the reference layer
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim dlg As New GeoCore.Tools.ValbeLix                                   ' File open dialog object with a filter for the content
            Dim rvPath As String = AppGlobals.Settings.inputDialogPath                  ' Get the input path for the file dialog from the Settings
            dlg.SetPath(rvPath)                                                         ' set the file dialogs path
            dlg.Filter = AddressOf FilterByReference                                    ' set the file dialogs filter
            Dim res As DialogResult = dlg.ShowDialog                                    ' show the file dialog
            Dim fl As GeoFileItem = dlg.GeoFileItem                                     ' get the fileitem from the file dialog
            If fl Is Nothing Then
                Return
            End If
            Dim vn As String = fl.FullFeatureName                                      'get layer name
            If fl.FileType = GeoFileType.FileGDB Then                             ' Set path to layer name or directory
                AppGlobals.Settings.inputDialogPath = fl.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fl.FullFileName)
            End If

            cmbRefLay.Items.Add(vn)                                     ' add file to the layer combo
            Dim ic As Integer = cmbRefLay.Items.Count - 1                                     ' Set the layer combo index to the newly added item
            ' Setting the index raises cmbRefLay_TextChanged, which clears the summary grid and
            ' reloads the field list for this layer.
            cmbRefLay.SelectedIndex = ic                                                       ' Set the layer combo index
            Finish_Check()
        Catch ex As Exception
            MsgBox(ex.Message)                                ' generic error message
        End Try
    End Sub
    ''' <summary>
    ''' Dialog filter for the reference layer
    ''' </summary>
    ''' <param name="fi">FileItem used in the dialog filter</param>
    Private Function FilterByReference(fi As Tools.FileItem) As Boolean
        Return (fi.GeoItem.GeoType = GeoType.Vector Or fi.GeoItem.GeoType = GeoType.Polyline Or fi.GeoItem.GeoType = GeoType.Point Or fi.GeoItem.GeoType = GeoType.Polygon)
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Hack to add a reaction to reference textbox text changing, as the text changed event does not fire correctly
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        ' Clearing the rows raises RowsRemoved, which reruns Finish_Check. The field list is then
        ' reloaded so that no summary rows or field choices from the previous join layer survive.
        pFlexGrid.Rows.Clear()
        PopulateTargetFields()
        Finish_Check()
    End Sub
    ''' <summary>
    ''' Adds summary fields from the join layer to the combobox
    ''' </summary>
    Private Sub PopulateTargetFields()
        cmbDisFields.Items.Clear()
        Dim lyr As String = cmbRefLay.Text
        If lyr.Length = 0 Then
            Exit Sub
        End If
        Dim layer As List(Of String) = FieldService.GetFieldNamesList(lyr, StringTable.Lookup(8148), False)
        If layer Is Nothing Then
            Exit Sub
        End If
        For Each nm As String In layer
            cmbDisFields.Items.Add(nm)
        Next
    End Sub
    ''' <summary>
    ''' Picking a field adds a grid row with a default method when the field's type can be
    ''' summarised.
    ''' </summary>
    Private Sub cmbDisFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDisFields.SelectedIndexChanged
        Dim lyr = cmbRefLay.Text
        If lyr.Length = 0 OrElse cmbDisFields.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim nm = cmbDisFields.Text
        ' The count taken before Rows.Add is the index of the new row. This holds only because
        ' AllowUserToAddRows is False, so there is no placeholder row.
        Dim newRow As Integer = pFlexGrid.Rows.Count
        Dim op As String = FieldService.GetFieldTypeName(lyr, nm, 0, 0)
        ' check that it can be used in the trafs (by type, not uniqueness of name)

        If op <> StringTable.Lookup(8244) Then
            pFlexGrid.Rows.Add()
            pFlexGrid.Item(0, newRow).Value = nm
            If op = StringTable.Lookup(8183) Then
                pFlexGrid.Item(1, newRow).Value = StringTable.Lookup(52234)
            Else
                pFlexGrid.Item(1, newRow).Value = StringTable.Lookup(52241)
            End If
        End If
        ' Resetting the text lets the same field be picked again. A repeated field is still sent
        ' only once, with its first method.
        cmbDisFields.Text = ""
        Finish_Check()
    End Sub
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try
            ' Clicks on the column header arrive with a RowIndex of -1.
            If (e.RowIndex = -1) Then
                Exit Sub
            End If

            ' The clicked cell is kept so that the list click handlers can write the chosen value
            ' back to it.
            m_col = e.ColumnIndex
            m_row = e.RowIndex

            Dim val As String = pFlexGrid.Item(m_col, m_row).Value.ToString


            lstOptions.Visible = False
            lstFields.Visible = False

            If (m_row > -1) Then
                lstOptions.Visible = False
                ' Only the Method column opens the option list. Attribute names are read-only.
                If (m_col = 1) Then
                    'define cell vars
                    Dim rect As Rectangle = pFlexGrid.GetCellDisplayRectangle(m_col, m_row, True)
                    Dim fn As String = pFlexGrid.Item(0, m_row).Value.ToString
                    Dim lyr As String = cmbRefLay.Text
                    Dim nm As String = fn
                    Dim op As String = FieldService.GetFieldTypeName(lyr, nm, 0, 0)
                    ' The option list sits on the same tab page as the grid, so the grid offset
                    ' plus the cell rectangle places it over the clicked cell.
                    Dim x As Integer = pFlexGrid.Left + rect.Left
                    Dim y As Integer = pFlexGrid.Top + rect.Top
                    Dim w As Integer = pFlexGrid.Item(m_col, m_row).Size.Width

                    'add string values for the list dialog
                    Dim nu() As String = {StringTable.Lookup(52241), StringTable.Lookup(52252)}
                    Dim ca() As String = {StringTable.Lookup(52234), StringTable.Lookup(52261), StringTable.Lookup(52268)}
                    Dim z As Integer
                    ' If the type matches neither lookup, the list keeps whatever DataSource it
                    ' had before.
                    If op = StringTable.Lookup(8183) Then
                        lstOptions.DataSource = ca
                    ElseIf op = StringTable.Lookup(8170) Then
                        lstOptions.DataSource = nu
                    End If
                    ' The height is 15 per item, capped at 80 once there are more than 5 items.
                    ' For example, 3 items give 45 and 6 items give 80, then each is multiplied by
                    ' ProductConstants.DefaultScale.
                    If lstOptions.Items.Count > 5 Then
                        z = 80
                    Else
                        z = lstOptions.Items.Count * 15
                    End If

                    lstOptions.Location = New Point(x, y)
                    lstOptions.Width = w
                    lstOptions.Height = CInt(z * ProductConstants.DefaultScale)
                    ' The current method is preselected so the list opens on the cell's value.
                    lstOptions.SelectedItem = val
                    lstOptions.Visible = True
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub lstOption_Click(sender As Object, e As EventArgs) Handles lstOptions.Click
        ' The option list's selected text replaces the method in the remembered cell.
        pFlexGrid.Item(m_col, m_row).Value = lstOptions.Text
        lstOptions.Visible = False
        Finish_Check()
    End Sub
    Private Sub lstFields_Click(sender As Object, e As EventArgs) Handles lstFields.Click
        pFlexGrid.Item(m_col, m_row).Value = lstFields.Text
        lstFields.Visible = False
        Finish_Check()
    End Sub
    ''' <summary>
    ''' Tests the input to allow only numbers, backspace, for the search tolerance
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        ' When FilterKeyChar returns True, the keystroke is dropped before it reaches the text
        ' box.
        e.Handled = NativeMethods.FilterKeyChar(tb, key, False)
    End Sub
    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        Finish_Check()
    End Sub
    ''' <summary>
    ''' Removing rows can bring the count to zero, which must disable Finish.
    ''' </summary>
    Private Sub pFlexGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles pFlexGrid.RowsRemoved
        Finish_Check()
    End Sub
End Class
