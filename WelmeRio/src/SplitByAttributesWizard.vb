' A wizard form collects an input layer, an output location and an attribute field, then runs a
' split-by-attributes operation and reports the outcome in the shared result dialog. The
' constructor loads the help page, fixes the accepted geometry types and fills the layer list.
' Choosing a layer refills the field list. Each change to the layer, result path or field text
' reruns Validation, which shows the first failing check in labMessage and enables cmdFinish only
' when every check passes. Each file dialog writes the folder it ends in back to
' AppGlobals.Settings, so the next dialog opens there.
Imports App
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix

Public Class SplitByAttributesWizard

#Region "Fields"

    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is ready when New builds
    ''' the help address from it.
    ''' </summary>
    Private _helpDirectory As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' These geometry types are passed to LayerService.LoadLayers. FilterInput tests the same four
    ''' types separately, so a change here must also be made there.
    ''' </summary>
    Private _inputTypes As List(Of GeoType)

#End Region

#Region "Init"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim htmHelpPath As String = StringTable.Lookup(26263) & _helpDirectory & StringTable.Lookup(87488)
        Me.helpBrowser.Navigate(htmHelpPath)

        _inputTypes = New List(Of GeoType)
        _inputTypes.Add(GeoType.Multipoint)
        _inputTypes.Add(GeoType.Polyline)
        _inputTypes.Add(GeoType.Polygon)
        _inputTypes.Add(GeoType.Table)

        Me.labMessage.Text = ""

        ' Runs after _inputTypes is filled, because LoadLayers receives that list.
        FillComboBoxByFeatureLayers()
    End Sub

#End Region

    ''' <summary>
    ''' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to Count. An
    ''' exception is shown in a message box and ends the fill with whatever items were already
    ''' added.
    ''' </summary>
    Private Sub FillComboBoxByFeatureLayers()
        ' LoadLayers replaces this empty Collection. The Nothing check below covers a null return.
        Dim fileItems As Collection = New Collection()

        Try
            fileItems = LayerService.LoadLayers(_inputTypes)

            If fileItems IsNot Nothing Then
                If fileItems.Count > 0 Then
                    For i As Integer = 1 To fileItems.Count Step 1
                        Me.cmbLay.Items.Add(fileItems.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As New ValbeLix()
            Dim inputDirectory As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(inputDirectory)
            ' The dialog shows only entries for which FilterInput returns True.
            fileDialog.Filter = AddressOf FilterInput
            fileDialog.ShowDialog()

            Dim selectedItem As GeoFileItem = fileDialog.GeoFileItem
            ' When the dialog yields no item, the combo box and the saved input path stay
            ' unchanged.
            If selectedItem Is Nothing Then Return

            Dim fullPath As String = selectedItem.FullFeatureName

            ' For a file geodatabase the saved path is the item's full file name itself. For other
            ' types it is the containing directory.
            If selectedItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If

            ' The path is added even if it is already listed, so picking the same layer twice
            ' gives duplicate entries. Selecting the new last index changes cmbLay.Text, which
            ' refills the field list.
            Me.cmbLay.Items.Add(fullPath)

            Dim ind As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = ind

            Validation()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterInput(item As FileItem) As Boolean
        Dim res As Boolean =
        (item.GeoItem.GeoType = GeoType.Multipoint) Or
        (item.GeoItem.GeoType = GeoType.Polyline) Or
        (item.GeoItem.GeoType = GeoType.Polygon) Or
        (item.GeoItem.GeoType = GeoType.Table)

        Return res
    End Function

    ''' <summary>
    ''' Only file geodatabase items pass, so the output location must be one.
    ''' </summary>
    Private Function FilterResults(item As FileItem) As Boolean
        Dim res As Boolean = False
        res = (item.GeoItem.FileType = GeoFileType.FileGDB)
        Return res
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try

            ' An output can only be chosen after a layer has been entered or picked.
            If (Me.cmbLay.Text = String.Empty) Then
                MsgBox(StringTable.Lookup(65631), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim outputDialog As New ValbeLix()
            Dim outputDirectory As String = AppGlobals.Settings.outputDialogPath
            outputDialog.SetPath(outputDirectory)
            outputDialog.Text = StringTable.Lookup(62161)
            outputDialog.Filter = AddressOf FilterResults

            Dim resultItem As GeoFileItem = outputDialog.SaveToWorkplace()

            Dim pathOut As String
            Dim checkDir As Boolean
            If Not resultItem Is Nothing Then
                pathOut = resultItem.FullFileName
                ' The saved output path is updated before the existence check, so it changes even
                ' when the chosen location is then rejected.
                AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(resultItem.FullFileName)
                checkDir = IO.Directory.Exists(pathOut)
                ' A returned item whose full name is not an existing directory is rejected. The
                ' result box is emptied, which leaves Finish disabled.
                If Not checkDir Then 'dir does not exist

                    MsgBox(StringTable.Lookup(62196) & pathOut)
                    Me.txtResult.Text = String.Empty
                    Return
                End If
            Else
                ' With no item, txtResult becomes empty and Validation then disables Finish with
                ' the missing-output message.
                pathOut = String.Empty
            End If


            ' Setting the text already raises txtResult_TextChanged and so runs Validation. The
            ' call below runs it once more.
            Me.txtResult.Text = Trim(pathOut)

            Validation()
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim rout As New CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim inputLayer As String = Me.cmbLay.Text
        Dim pathOutput As String = Me.txtResult.Text

        Dim validWorkspace As String = ""
        ' When the layer check fails, the text it writes into validWorkspace is shown in the
        ' result dialog, and the wizard closes without splitting.
        If Not InputValidator.CheckLayerSelection(inputLayer, validWorkspace, "") Then

            Dim resultMess As String
            resultMess = validWorkspace
            AppContext.MainForms.ResultDialog.labRes.Text = resultMess
            AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            AppContext.MainForms.ResultDialog.Left = Me.Left
            AppContext.MainForms.ResultDialog.Top = Me.Top
            AppContext.MainForms.ResultDialog.Owner = Me.Owner
            AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim prefix As String = Me.txtPrefix.Text
        Dim attrFiled As String = Me.cmbDisFields.Text
        ' A return value of 0 counts as success. Any other value clears ResultStore.ResultPath and
        ' shows the failure text.
        Dim res As Integer = rout.SplitByAttributes(inputLayer, pathOutput, attrFiled, prefix)

        If res = 0 Then
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = String.Empty
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The shared result dialog opens at the wizard's top-left corner and is owned by the
        ' wizard's owner.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()

        ' The wizard is closed and disposed only after the modal result dialog has been dismissed.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub




    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' The field list is refilled before Validation, so the field combo matches the current
        ' layer when its text is checked.
        FillFieldsAttributeTable()
        Validation()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        Validation()
    End Sub

#Region "Validation"

    ''' <summary>
    ''' Checks run in a fixed order: layer text not blank, layer path accepted by PathValidator,
    ''' output not blank, field not blank, and field present in the layer. The first failure sets
    ''' its message, disables Finish and returns.
    ''' </summary>
    Private Sub Validation()

        Dim input As String = cmbLay.Text

        If Trim(input).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If

        Dim valid As String
        Dim tempInput As String
        tempInput = input
        valid = StringTable.Lookup(1586)
        ' The layer path is checked against a table-supplied argument. A rejected path stops
        ' validation before the output is looked at.
        Dim isValidInput As Boolean = PathValidator.IsValidPath(tempInput, valid)

        If Not isValidInput Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If

        Dim output As String = txtResult.Text

        If Trim(output).Length = 0 Then
            labMessage.Text = StringTable.Lookup(62263)
            cmdFinish.Enabled = False
            Return
        End If


        If Trim(cmbDisFields.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(87370)
            cmdFinish.Enabled = False
            Return
        End If

        ' The trimmed field text is checked against the layer's fields, so typing a name works as
        ' well as selecting one.
        Dim exist As Boolean = FieldService.CheckFieldExistence(input, Trim(cmbDisFields.Text))
        If Not exist Then
            labMessage.Text = StringTable.Lookup(87413)
            cmdFinish.Enabled = False
            Return
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

#End Region

    ''' <summary>
    ''' Clears the field list first, so an empty layer text or a Nothing result from FieldService
    ''' leaves the list empty.
    ''' </summary>
    Private Sub FillFieldsAttributeTable()
        cmbDisFields.Items.Clear()

        Dim temp As String = cmbLay.Text
        If temp.Length = 0 Then
        Else

            Dim names As List(Of String) = FieldService.GetFieldNamesList(temp, StringTable.Lookup(8196), False)
            If names Is Nothing Then
                Return
            End If
            For Each nAme As String In names
                cmbDisFields.Items.Add(nAme)
            Next
        End If
    End Sub

    Private Sub cmbDisFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDisFields.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' This handler is bound to both TextChanged and SelectedIndexChanged, so selecting a field can
    ''' run Validation twice. The result is the same either way.
    ''' </summary>
    Private Sub cmbDisFields_TextChanged(sender As Object, e As EventArgs) Handles cmbDisFields.TextChanged, cmbDisFields.SelectedIndexChanged
        Validation()
    End Sub
End Class
