' Windows Forms wizard that collects an event table, a route ID field, a dissolve field, from and
' to measure fields and an output table, then runs route event concatenation and reports the
' outcome in the shared result dialog. The constructor fills the event table list. Choosing a
' table, by typing or browsing, rebuilds the field lists. Every input change goes through
' SetButtonStatus, which enables Finish only when all checks pass. cmdFinish_Click then runs the
' concatenation, shows the result dialog and closes the wizard.
Imports App


Public Class ConcatenateEventsWizard

    ''' <summary>
    ''' Field initialisers run when the form instance is created, so the workspace directory must
    ''' already be available by then.
    ''' </summary>
    Dim _helpFilePath As String = App.AppContext.Workspace.Info.DirectoryPath & "\IxsaRix\Index.html"
    Dim _tableWithReference As List(Of GeoCore.GeoType)
    Dim _tableWithLine As List(Of GeoCore.GeoType)

    Public Sub New()

        InitializeComponent()
        ' The looked-up string is appended directly after the help file path, so it becomes part
        ' of the navigated URL.
        Dim Url As String = "file://" & _helpFilePath & StringTable.Lookup(70670)
        Me.helpBrowser.Navigate(Url)
        labMessage.Text = ""
        ' Fills the table list before the user can interact, so a preloaded layer can be picked
        ' without browsing.
        InsertDataToUI()
    End Sub
   
#Region "UI Utility"

    ''' <summary>
    ''' Appends each layer name returned by LayerService.LoadLayers to cmbEventTable; a Nothing
    ''' result leaves the list untouched.
    ''' </summary>
    Private Sub InsertDataToUI()

        Dim TableList As New Collection

        ' Any exception while loading is shown in a message box, leaving the list as filled so far.
        Try
            TableList = LayerService.LoadLayers(Me._tableWithLine)

            If TableList Is Nothing Then
                Exit Sub
            Else
                If TableList.Count > 0 Then
                    ' A VB Collection is 1-based, so three entries are read at indices 1, 2 and 3.
                    For I As Integer = 1 To TableList.Count
                        Me.cmbEventTable.Items.Add(TableList(I))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used as the save dialog's filter in cmdResult_Click; an item passes only when its file type
    ''' is FileGDB.
    ''' </summary>
    Private Function IsTable(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB
    End Function
  
    ''' <summary>
    ''' Asks for an output location, turns the chosen item into a table name and checks an existing
    ''' table. The full path it builds goes into txtResult, which revalidates the form.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            Dim ResultTableName As String
            Dim tableValid As Boolean
            Dim tableExist As Boolean
            Dim fileItem As GeoCore.GeoFileItem

            ' The output is chosen only after an event table has been given.
            If cmbEventTable.Text = String.Empty Then
                MsgBox("Select event table first.", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim saveDialog As New GeoCore.Tools.ValbeLix
            Dim initialDir As String = AppGlobals.Settings.outputDialogPath
            saveDialog.SetPath(initialDir)
            saveDialog.Filter = AddressOf IsTable
            fileItem = saveDialog.Save

            If fileItem IsNot Nothing Then
                ' For a FileGDB item the feature name becomes the table name and the geodatabase
                ' path itself is remembered as the next start folder; other types use the file
                ' name and remember its directory.
                Select Case fileItem.FileType
                    Case GeoCore.GeoFileType.FileGDB
                        ResultTableName = fileItem.FullFeatureName
                        AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                    Case Else
                        ResultTableName = fileItem.FullFileName
                        AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
                End Select

                ' A path that passes this check counts as an existing table, which must then pass
                ' IsLayerFileValid or the name is cleared.
                tableExist = PathValidator.IsValidPath(ResultTableName, StringTable.Lookup(1586))
                If tableExist = True Then

                    tableValid = LayerService.IsLayerFileValid(ResultTableName)
                    If tableValid = False Then
                        MsgBox("Could not delete the existing table:" & vbNewLine & ResultTableName, MsgBoxStyle.OkOnly)
                        ResultTableName = String.Empty
                    End If

                End If
            Else
                ' A cancelled dialog leaves an empty name, which is still passed to
                ' BuildResultPath below.
                ResultTableName = String.Empty
            End If

            Dim FullTableName As String = LayerService.BuildResultPath(ResultTableName)

            txtResult.Text = FullTableName
            SetButtonStatus()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            ' Clearing the result box fires TextChanged, so SetButtonStatus disables Finish.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' The run object is created before validation. A failed layer check shows its message;
    ''' otherwise a return of 0 from ConcatenateRouteEvents counts as success and saves the result
    ''' path, and any other value clears it.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim run As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim EventTableName = Me.cmbEventTable.Text
        Dim ResultTableName As String = txtResult.Text
        Dim MessageString As String = ""
        If InputValidator.CheckLayerSelection(EventTableName, MessageString, "") = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = MessageString
            ' The result dialog opens at the wizard's top-left corner with the wizard's owner.
            ' After it is dismissed, the wizard is closed and disposed, so each wizard instance
            ' runs at most once.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim M4 As DialogResult
            M4 = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
        Else
            Dim LocationField = Me.cmbEventField.Text
            Dim MField As String = cmbDissolveField.Text
            Dim StartField As String = cmbMFrom.Text
            Dim EndField As String = MToBox.Text

            Dim M As Integer = run.ConcatenateRouteEvents(EventTableName, ResultTableName, LocationField, MField, StartField, EndField)
            If M = 0 Then
                ResultStore.SaveResultPath(ResultTableName)
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Route event concatenation completed."

            Else
                ' Clearing the stored path on failure keeps an earlier result path from standing
                ' for this failed run.
                ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Error during route event concatenation."
            End If

            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim M2 As DialogResult

            M2 = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' A result path typed by hand is revalidated on every keystroke.
    ''' </summary>
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        SetButtonStatus()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure sets its message, disables Finish and
    ''' returns, so only one message shows at a time. The order is event table, result name, route
    ''' ID field, dissolve field, from measure, to measure.
    ''' </summary>
    Private Sub SetButtonStatus()
        Dim TableName As String
        Dim ResultName As String

        If Trim(cmbEventTable.Text).Length = 0 Then
            labMessage.Text = "Table with referencing has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        Else
            ' TableName is set only here. The early exits above ensure it is assigned before the
            ' field existence checks use it.
            TableName = cmbEventTable.Text
            If PathValidator.IsValidPath(TableName, StringTable.Lookup(1586)) = False Then
                labMessage.Text = StringTable.Lookup(70269)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ResultName = txtResult.Text
        If Trim(ResultName).Length = 0 Then
            labMessage.Text = "Result table name has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(cmbEventField.Text).Length = 0 Then
            labMessage.Text = "Route ID field has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If FieldService.CheckFieldExistence(TableName, Trim(cmbEventField.Text)) = False Then
                labMessage.Text = StringTable.Lookup(70373)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        If Trim(cmbDissolveField.Text).Length = 0 Then
            labMessage.Text = "Dissolve field has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If FieldService.CheckFieldExistence(TableName, Trim(cmbDissolveField.Text)) = False Then
                labMessage.Text = StringTable.Lookup(70483)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' The measure fields are checked only for being non-empty, not for existing in the table.
        If Trim(cmbMFrom.Text).Length = 0 Then
            labMessage.Text = "Measure field From has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(MToBox.Text).Length = 0 Then
            labMessage.Text = "Measure field To has not been defined."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
        Return

    End Sub
    ''' <summary>
    ''' Lets the user pick a table, adds its name to the list and selects it; selecting changes the
    ''' combo text, which rebuilds the field lists and revalidates.
    ''' </summary>
    Private Sub cmdGetEventTable_Click(sender As Object, e As EventArgs) Handles cmdGetEventTable.Click

        Try
            Dim TableName As String
            Dim fileItem As GeoCore.GeoFileItem

            Dim openDialog As New GeoCore.Tools.ValbeLix
            Dim initialDir As String = AppGlobals.Settings.inputDialogPath
            openDialog.SetPath(initialDir)
            openDialog.OpenTable()
            fileItem = openDialog.GeoFileItem
            If fileItem Is Nothing Then Exit Sub

            TableName = fileItem.FullFeatureName
            ' Same start folder rule as for output: a geodatabase is remembered itself, other
            ' files by their directory.
            If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
            End If

            cmbEventTable.Items.Add(TableName)


            ' Selects the item just added, which is the last one; with two items already listed,
            ' the count becomes 3 and index 2 is selected.
            Dim itemCount As Integer = cmbEventTable.Items.Count - 1
            cmbEventTable.SelectedIndex = itemCount


            Call SetButtonStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function CheckDBFormat(ByVal Item As GeoCore.Tools.FileItem) As Boolean
        ' Accepts every item.
        Return True
    End Function

    Private Sub cmbEventTable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEventTable.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Field lists are rebuilt before validation, so the field combos offer the new table's fields.
    ''' </summary>
    Private Sub cmbEventTable_TextChanged(sender As Object, e As EventArgs) Handles cmbEventTable.TextChanged
        InsertFieldDataToUI()
        SetButtonStatus()
    End Sub

    Private Sub cmbEventTable_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim fsender As TextBox = DirectCast(sender, TextBox)
        Dim charcode As Char = e.KeyChar
        ' When FilterKeyChar returns True, Handled suppresses the key; the sender must be a
        ' TextBox for the cast to succeed.
        e.Handled = NativeMethods.FilterKeyChar(fsender, charcode, False)
    End Sub

    Private Sub cmbEventField_TextChanged(sender As Object, e As EventArgs)
        SetButtonStatus()
    End Sub

    ''' <summary>
    ''' Clears all four field combos, then fills the route ID and dissolve combos from one field
    ''' lookup and both measure combos from a second. An empty table name leaves all four empty.
    ''' </summary>
    Private Sub InsertFieldDataToUI()

        cmbEventField.Items.Clear()
        cmbDissolveField.Items.Clear()
        cmbMFrom.Items.Clear()
        MToBox.Items.Clear()

        Dim TableName As String = cmbEventTable.Text
        If TableName.Length = 0 Then Exit Sub

        Dim FieldList As List(Of String) = FieldService.GetFieldNamesList(TableName, StringTable.Lookup(8196), False)
        ' A Nothing result here also skips the measure field lookup, so all four combos stay
        ' empty.
        If FieldList Is Nothing Then Exit Sub


        For Each s As String In FieldList
            Me.cmbEventField.Items.Add(s)

            Me.cmbDissolveField.Items.Add(s)
        Next



        FieldList = FieldService.GetFieldNamesList(TableName, StringTable.Lookup(8183), False)
        ' Here the route ID and dissolve combos stay filled while both measure combos stay empty.
        If FieldList Is Nothing Then Exit Sub

        For Each s As String In FieldList
            Me.cmbMFrom.Items.Add(s)

            Me.MToBox.Items.Add(s)

        Next

    End Sub

#End Region

    ''' <summary>
    ''' A selection change in any of the four field combos revalidates the form, so Finish tracks
    ''' the current choices.
    ''' </summary>
    Private Sub cmbEventField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEventField.SelectedIndexChanged
        SetButtonStatus()
    End Sub

    Private Sub cmbDissolveField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDissolveField.SelectedIndexChanged
        SetButtonStatus()
    End Sub

    Private Sub cmbMFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMFrom.SelectedIndexChanged
        SetButtonStatus()
    End Sub

    Private Sub MToBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MToBox.SelectedIndexChanged
        SetButtonStatus()
    End Sub
End Class
