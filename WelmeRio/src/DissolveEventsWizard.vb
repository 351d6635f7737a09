' The dialog lets the user pick a point event table, choose its fields and an output name, and
' then run a route-event dissolve through an external runner. The table combo is filled at
' construction and by the browse button, and any change to its text refills the four field combos
' through populateLists. Every edit to a combo or to the output text calls setFinishButton, which
' enables Finish only when each input passes its checks in order. The folders last used for
' browsing are written back to shared application settings, so the next dialog opens there. Finish
' validates the table again, runs the dissolve, records the result path only when the status is
' zero, shows the shared result dialog over this one, and closes.
Imports GeoCore

Public Class DissolveEventsWizard

    ''' <summary>
    ''' Built once from the workspace directory when the field is initialised; the constructor opens
    ''' it in the help browser at the "#rbk" anchor.
    ''' </summary>
    Private aHelpFile As String = App.AppContext.Workspace.Info.DirectoryPath + "\EtHelp\SYMBOLOGY.HTM"
    Private aLineEventTables As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' Passed to LoadLayers to get the layers offered in the event table combo.
    ''' </summary>
    Private aPointEventTables As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Creates a new instance of the dialog.
    ''' </summary>
    ''' <remarks>
    ''' In addtion to creating the dialog we also populate various controls.
    ''' </remarks>
    Public Sub New()
        ' Must run first, because the browser, the label and the combos below do not exist until
        ' the designer code creates them.
        Me.InitializeComponent()
        Dim strExecute As String = "file://" + aHelpFile + "#rbk"
        helpBrowser.Navigate(strExecute)
        Me.labMessage.Text = ""

        ' Fills the table combo at construction, so a table can be picked without browsing.
        Me.createEventLayerList()
    End Sub

    ''' <summary>
    ''' Create a list of event tables to come up in a combo box
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub createEventLayerList()

        Dim lEventLayers As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Try
            lEventLayers = App.LayerService.LoadLayers(aPointEventTables)

            If Not lEventLayers Is Nothing Then
                If lEventLayers.Count > 0 Then
                    Dim lIndex As Integer
                    ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
                    For lIndex = 1 To lEventLayers.Count
                        Me.cmbEventTable.Items.Add(lEventLayers(lIndex))
                    Next

                End If
            End If
        Catch ex As Exception
            ' A load error is only reported, and the dialog still opens with whatever the combo
            ' holds.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The save dialog's filter: only file geodatabase and shapefile items are offered as output
    ''' targets.
    ''' </summary>
    Private Function outputNewTableFilter(ByVal aFileItem As GeoCore.Tools.FileItem) As Boolean
        If (aFileItem.GeoItem.FileType = GeoFileType.FileGDB) Or _
             (aFileItem.GeoItem.FileType = GeoFileType.Shapefile) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Select the output table for the dissolve result
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdGetOutput(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' No output can be chosen before a table, because setFinishButton checks the table
            ' first.
            If cmbEventTable.Text = String.Empty Then
                MsgBox("Select an event table first.", MsgBoxStyle.OkOnly, "Dissolve Route Events")
                Return
            End If

            Dim lCheck As Boolean
            Dim lResult As Boolean
            Dim lFile As GeoFileItem


            Dim lDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim lOutputDialogPath As String = App.AppGlobals.Settings.outputDialogPath
            lDialog.SetPath(lOutputDialogPath)

            lDialog.Filter = AddressOf Me.outputNewTableFilter
            lFile = lDialog.Save()
            Dim outputPath As String
            If Not lFile Is Nothing Then
                ' For a file geodatabase the output is the feature name inside it, and the
                ' remembered folder is the database itself. For a shapefile the output is the
                ' file, and the remembered folder is its parent: d:\work\out.shp keeps d:\work.
                If lFile.FileType = GeoFileType.FileGDB Then
                    outputPath = lFile.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = lFile.FullFileName
                Else
                    outputPath = lFile.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(lFile.FullFileName)
                End If

                ' The layer-file check runs only when the path check passes. A failed layer-file
                ' check clears the path after showing the message.
                lCheck = App.PathValidator.IsValidPath(outputPath, ".shp")

                If lCheck Then
                    lResult = App.LayerService.IsLayerFileValid(outputPath)
                    If (lResult = False) Then
                        MsgBox("Invalid table name: " & outputPath)
                        outputPath = ""
                    End If
                End If

            Else
                ' A cancelled save also leaves an empty path.
                outputPath = ""
            End If


            ' The result path is built even from an empty path. Setting the text also raises
            ' txtResult.TextChanged, which calls setFinishButton again.
            Dim lNewName As String = App.LayerService.BuildResultPath(outputPath)
            Me.txtResult.Text = lNewName
            Me.setFinishButton()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' An empty output makes setFinishButton disable Finish.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub

    '''<summary>
    ''' Add a route to the map based on a point event table
    ''' </summary>
    ''' <remarks>
    '''</remarks>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' The runner gets the application's startup folder.
        Dim outRun As New AlneRix.CYVOVOOutRun(True, System.Windows.Forms.Application.StartupPath())

        Dim lEventTable As String = Me.cmbEventTable.Text
        Dim lOutputName As String = Me.txtResult.Text
        Dim lMessage As String = ""
        Dim lCheck As Boolean
        ' The selection is checked again here because the combo text can be typed freely. The text
        ' left in lMessage is what the user sees on failure.
        lCheck = App.InputValidator.CheckLayerSelection(lEventTable, lMessage, "")

        If (lCheck = False) Then
            ' The shared result dialog is reused. It is placed at this form's top-left corner and
            ' given the same owner, so it appears over the wizard.
            App.AppContext.MainForms.ResultDialog.labRes.Text = lMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim lResult As DialogResult
            lResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
            ' The wizard closes after the result dialog, whether or not the check passed.
            Me.Close()
            Me.Dispose()
        Else
            Dim lEventField As String = cmbEventField.Text
            Dim lDissolveField As String = cmbDissolveField.Text
            Dim lFrom As String = cmbMFrom.Text
            Dim lTo As String = cmbMTo.Text
            ' The returned status is an integer, and zero is treated as success.
            Dim lStats As Integer = outRun.DissolveRouteEvents(lEventTable, lOutputName, lEventField, lDissolveField, lFrom, lTo)

            If (lStats = 0) Then
                ' Only a successful run stores the output path. Otherwise ResultPath is cleared so
                ' no earlier path stays behind, and the message is built from the status code.
                App.ResultStore.SaveResultPath(lOutputName)
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Feature class created."

            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.FieldService.CreateEventFLstatsMessage(lStats)
            End If

            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim lResult As DialogResult
            lResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    'value change
    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ' Wired to txtResult, so every change to the output name re-evaluates Finish.
        Me.setFinishButton()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, and the first failure sets the message, disables Finish and
    ''' stops. So only the earliest problem is shown. For example, with a valid table and an empty
    ''' output, the message is "Invalid Output table" even if no fields are chosen.
    ''' </summary>
    Private Sub setFinishButton()
        Dim lInputTable As String = Me.cmbEventTable.Text

        If (Trim(cmbEventTable.Text).Length = 0) Then
            Me.labMessage.Text = "Requires an event table"
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' The table text must also pass the path check with ".shp", not just be non-empty.
        If Not App.PathValidator.IsValidPath(lInputTable, ".shp") Then
            Me.labMessage.Text = "Requires an existing event table"
            Me.cmdFinish.Enabled = False
            Return
        End If

        Dim lOutputTable As String = Me.txtResult.Text
        If (Trim(lOutputTable).Length = 0) Then
            Me.labMessage.Text = "Invalid Output table"
            Me.cmdFinish.Enabled = False
            Return
        End If



        If (Trim(Me.cmbEventField.Text).Length = 0) Then
            Me.labMessage.Text = "Requires event measure field"
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' Each chosen field must exist in the selected table, not just be typed.
        If Not App.FieldService.CheckFieldExistence(lInputTable, Trim(Me.cmbEventField.Text)) Then
            Me.labMessage.Text = "Invalid event measure field"
            Me.cmdFinish.Enabled = False
            Return
        End If

        If (Trim(Me.cmbDissolveField.Text).Length = 0) Then
            Me.labMessage.Text = "Requires a input table"
            Me.cmdFinish.Enabled = False
            Return
        End If

        If Not App.FieldService.CheckFieldExistence(lInputTable, Trim(Me.cmbDissolveField.Text)) Then
            Me.labMessage.Text = "Invalid dissolve field"
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' The measure from and to fields are only checked for being non-empty, not for existing in
        ' the table.
        If (Trim(Me.cmbMFrom.Text).Length = 0) Then
            Me.labMessage.Text = "Requires measure from value"
            Me.cmdFinish.Enabled = False
            Return
        End If

        If (Trim(Me.cmbMTo.Text).Length = 0) Then
            Me.labMessage.Text = "Requires measure to value value"
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' Reached only when every check above has passed.
        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    Private Sub cmdInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetEventTable.Click

        Try
            Dim lFileName As String
            Dim lFile As GeoFileItem

            Dim lDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim lInputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            lDialog.SetPath(lInputDialogPath)
            ' The chosen item is then read from the dialog's GeoFileItem property. Nothing means
            ' the user cancelled.
            Dim lOpened As GeoFileItem = lDialog.OpenTable

            lFile = lDialog.GeoFileItem
            If lFile Is Nothing Then
                Return
            End If

            lFileName = lFile.FullFeatureName

            ' The remembered folder follows the same rule as the output: the geodatabase itself,
            ' or a shapefile's parent folder.
            If lFile.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = lFile.FullFileName

            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(lFile.FullFileName)

            End If

            ' The table is appended and then selected. Selecting it changes the combo text, which
            ' raises TextChanged and refills the field lists. Browsing to the same table twice
            ' adds a second entry.
            Me.cmbEventTable.Items.Add(lFileName)

            Dim lIndex As Integer = Me.cmbEventTable.Items.Count - 1
            Me.cmbEventTable.SelectedIndex = lIndex
            Me.setFinishButton()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Accepts every item offered.
    ''' </summary>
    Private Function InputTableFilter(ByVal aFileItem As GeoCore.Tools.FileItem) As Boolean
        Return True
    End Function


    Private Sub cmbEventTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEventTable.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Any change to the table text, typed or selected, rebuilds the field lists, so earlier field
    ''' choices are lost.
    ''' </summary>
    Private Sub cmbInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEventTable.TextChanged
        Me.populateLists()
        Me.setFinishButton()
    End Sub

    Private Sub keyPressHandellerNum(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim sn As TextBox = CType(sender, TextBox)
        Dim c As Char
        c = e.KeyChar
        ' The key is suppressed when FilterKeyChar returns True.
        e.Handled = App.NativeMethods.FilterKeyChar(sn, c, False)
    End Sub

    Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.setFinishButton()
    End Sub

    Private Sub populateLists()
        ' All four combos are cleared first, so an empty table name or a failed field lookup
        ' leaves them empty.
        Me.cmbEventField.Items.Clear()
        Me.cmbDissolveField.Items.Clear()
        Me.cmbMFrom.Items.Clear()
        Me.cmbMTo.Items.Clear()
        Dim lTable As String
        lTable = cmbEventTable.Text
        If lTable.Length = 0 Then
            Return
        End If

        Dim lFieldName As String
        Dim lFieldNames As List(Of String)

        ' Numeric fields fill both the event measure and dissolve combos.
        lFieldNames = App.FieldService.GetFieldNamesList(lTable, GeoCore.ETWizardConstants.numericalFields, False)
        If lFieldNames Is Nothing Then
            Return
        End If

        For Each lFieldName In lFieldNames
            Dim lIndex = Me.cmbEventField.Items.Add(lFieldName)
            Me.cmbDissolveField.Items.Add(lFieldName)

        Next

        ' The measure from and to combos are filled from a second query with the same criteria.
        lFieldNames = App.FieldService.GetFieldNamesList(lTable, GeoCore.ETWizardConstants.numericalFields, False)
        If lFieldNames Is Nothing Then
            Return
        End If

        For Each lFieldName In lFieldNames
            Dim lIndex = Me.cmbMFrom.Items.Add(lFieldName)
            Dim lIndex2 = Me.cmbMTo.Items.Add(lFieldName)

        Next

    End Sub

    ''' <summary>
    ''' Each field selection re-evaluates whether Finish can be enabled.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEventField.SelectedIndexChanged
        Me.setFinishButton()
    End Sub

    Private Sub cmbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDissolveField.SelectedIndexChanged
        Me.setFinishButton()
    End Sub

    Private Sub cmbMFrom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMFrom.SelectedIndexChanged
        Me.setFinishButton()
    End Sub

    Private Sub cmbTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMTo.SelectedIndexChanged
        Me.setFinishButton()
    End Sub
End Class
