''' <summary>
''' Collects the inputs for a polyline cleaning run on a form: an input polyline layer, a result
''' path, an optional second output path in txtDupResult, a tolerance and a field name. It then
''' hands them to CleanPolylines and reports the outcome in the shared ResultDialog. The input layer
''' comes either from the list LoadLayers returns for the Polyline type or from a browse dialog
''' filtered to polylines. Output paths come from a save dialog whose chosen location is written
''' back to the app settings for the next browse. Changing the layer text refreshes the default
''' tolerance, the field list and the validation, in that order. ValidateInput is the one place that
''' enables or disables cmdFinish, and the change handlers and browse buttons call it after updating
''' their inputs.
''' </summary>
Public Class CleanPolylineWizard

    ''' <summary>
    ''' Built from the workspace directory when the form is created; the constructor adds a file URL
    ''' prefix and a looked-up suffix before navigating the embedded browser to it.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\Resources\Help\Clean_polylines_help.htm"
    Private geoTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim hrs As String = "File:///" & helpPath & App.StringTable.Lookup(98183)
        Me.helpBrowser.Navigate(hrs)

        ' This is the type list passed to LoadLayers, so the combo is first filled only with
        ' polyline layers; it must exist before FillLayers runs.
        Me.geoTypes = New List(Of GeoCore.GeoType)
        Me.geoTypes.Add(GeoCore.GeoType.Polyline)
        Me.labMessage.Text = ""
        Me.FillLayers()

    End Sub

    ''' <summary>
    ''' Lets the user browse for a polyline layer that is not in the preloaded list. The chosen name
    ''' is appended to the combo and selected, which changes the combo text and so runs the text
    ''' change handler before the explicit ValidateInput call.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try

            Dim GeoFileItem As GeoCore.GeoFileItem
            Dim dlg As GeoCore.Tools.ValbeLix

            dlg = New GeoCore.Tools.ValbeLix

            Dim fileFullName As String = App.AppGlobals.Settings.inputDialogPath

            dlg.SetPath(fileFullName)
            dlg.Filter = AddressOf ClassFilter
            dlg.ShowDialog()

            GeoFileItem = dlg.GeoFileItem

            ' With no item chosen, the combo and settings are left unchanged.
            If GeoFileItem Is Nothing Then Return

            Dim RootName As String = GeoFileItem.FullFeatureName

            'Save DialogPath
            If GeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                ' For a file geodatabase the stored path is the geodatabase itself, so the next
                ' dialog opens inside it; for other types only the containing folder is kept.
                App.AppGlobals.Settings.inputDialogPath = GeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(GeoFileItem.FullFileName)
            End If

            Me.cmbLay.Items.Add(RootName)
            ' The new item is always last, so its index is Count - 1; selecting it makes it the
            ' combo text.
            Dim LayItem As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = LayItem

            Me.ValidateInput()

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.OkOnly)

        End Try

    End Sub

    ''' <summary>
    ''' Filter for the input browse: keeps only items whose geometry type is Polyline.
    ''' </summary>
    Private Function ClassFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    ''' <summary>
    ''' Filter for both save dialogs: accepts file geodatabase or shapefile targets, with no check
    ''' on geometry type.
    ''' </summary>
    Private Function AttributeFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Chooses the main output path. It requires an input layer first, builds and checks the full
    ''' name, and writes what BuildResultPath returns into txtResult, whose change handler
    ''' revalidates.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If Me.cmbLay.Text = String.Empty Then
                Dim MessageBox As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If

            Dim NameResult As String
            Dim exist As Boolean
            Dim Dir As Boolean
            Dim GeoFileItem As GeoCore.GeoFileItem
            Dim dlg As GeoCore.Tools.ValbeLix

            dlg = New GeoCore.Tools.ValbeLix
            Dim fileFullname As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(fileFullname)
            dlg.Filter = AddressOf AttributeFilter
            GeoFileItem = dlg.Save()

            If GeoFileItem IsNot Nothing Then

                If GeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Inside a geodatabase the result name is the geodatabase path, a looked-up
                    ' separator and the new layer name; other outputs use the file path alone.
                    NameResult = GeoFileItem.FullFileName & App.StringTable.Lookup(5310) & GeoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = GeoFileItem.FullFileName
                Else
                    NameResult = GeoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(GeoFileItem.FullFileName)
                End If

                ' The layer check runs only when the path passes IsValidPath; a layer it rejects
                ' shows a message and falls back to an empty name.
                exist = App.PathValidator.IsValidPath(NameResult, App.StringTable.Lookup(1586))
                If exist Then
                    Dir = App.LayerService.IsLayerFileValid(NameResult)
                    If Dir = False Then
                        Dim MessageBox As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & NameResult)
                        NameResult = String.Empty
                    End If
                End If
            Else
                ' With no item chosen, BuildResultPath is still called, here with an empty name.
                NameResult = String.Empty
            End If

            Dim TempFile As String = App.LayerService.BuildResultPath(NameResult)
            Me.txtResult.Text = TempFile

            Me.ValidateInput()

        Catch ex As Exception

            Dim MessageBox As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            ' Clearing the box on failure disables cmdFinish through ValidateInput.
            Me.txtResult.Text = String.Empty

        End Try
    End Sub


    ''' <summary>
    ''' Runs the cleaning. The layer selection is checked again first; if that fails, the message
    ''' goes to ResultDialog and the form closes without running. Otherwise the tolerance, the
    ''' second output path and the field text go to CleanPolylines, and a return of 0 counts as
    ''' success.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim ob As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim oInLay As String = Me.cmbLay.Text
        Dim oOutLay As String = Me.txtResult.Text
        Dim OMessage As String = ""
        Dim c As Boolean = App.InputValidator.CheckLayerSelection(oInLay, OMessage, "")
        If c = False Then
            ' ResultDialog is placed at this form's position and given this form's owner, so it
            ' opens where the wizard was.
            App.AppContext.MainForms.ResultDialog.labRes.Text = OMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            ' The form is closed and disposed on both the rejection path and the normal path, so
            ' it is not reused after Finish.
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim DupLayer As String = Me.txtDupResult.Text

        Dim en As Double
        ' A tolerance that is not numeric after trimming, including an empty box, is replaced by
        ' the layer's default. Otherwise the trimmed text is converted implicitly to Double, e.g.
        ' " 0.5 " gives 0.5.
        If Not IsNumeric(Trim(Me.txtTolerance.Text)) Then
            en = App.LayerService.GetDefaultFuzzyTolerance(oInLay)
        Else
            en = Trim(Me.txtTolerance.Text)
        End If
        Dim OFields As String = Me.cmbFields.Text
        Dim i As Integer = ob.CleanPolylines(oInLay, oOutLay, en, DupLayer, OFields)

        ' Only a return of 0 saves the output path to ResultStore; any other value clears the
        ' stored path and shows the failure text.
        If i = 0 Then
            App.ResultStore.SaveResultPath(oOutLay)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Order matters: ResetTolerance and FillFields read the new layer text before ValidateInput
    ''' decides whether Finish is enabled. Typing a layer name runs all three on each keystroke.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        Me.ResetTolerance()
        Me.FillFields()
        Me.ValidateInput()
    End Sub

    ''' <summary>
    ''' Any change to the result path, including the clear after an error, re-runs validation.
    ''' </summary>
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        Me.ValidateInput()
    End Sub

    'Message error and enable/disable cmdFinish
    Private Sub ValidateInput()
        ' Checks run in order and stop at the first failure: empty layer, invalid layer path,
        ' empty result path. Only when all pass is the message cleared and Finish enabled. The
        ' units label is refreshed once the layer path is valid, even while the result path is
        ' still empty.
        Dim lay As String = Me.cmbLay.Text

        If Trim(lay).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Dim FileName As String = lay
        Dim c As Boolean = App.PathValidator.IsValidPath(FileName, App.StringTable.Lookup(1586))
        If c = False Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(lay)

        Dim oInlay As String = Me.txtResult.Text
        If Trim(oInlay).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Return
        Else
            Me.labMessage.Text = ""
            Me.cmdFinish.Enabled = True
        End If

    End Sub

    Private Sub grFuzzy_Enter(sender As Object, e As EventArgs)

    End Sub

    Private Sub tabWiz_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmbFields_SelectedIndexChanged(sender As Object, e As EventArgs)
        Me.ValidateInput()
    End Sub

    Private Sub cmbFields_TextChanged(sender As Object, e As EventArgs)
        Me.ValidateInput()
    End Sub

    ''' <summary>
    ''' LoadLayers returns a 1-based Collection, hence the loop from 1 to Count. A Nothing or empty
    ''' result leaves the combo empty without a message.
    ''' </summary>
    Private Sub FillLayers()
        Dim layers As New Collection
        Try
            layers = App.LayerService.LoadLayers(Me.geoTypes)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    For i As Integer = 1 To layers.Count
                        Me.cmbLay.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Same save-dialog flow as cmdResult_Click, but the built path goes to txtDupResult, which
    ''' cmdFinish passes as the second output to CleanPolylines. ValidateInput never reads
    ''' txtDupResult, so leaving it empty does not block Finish.
    ''' </summary>
    Private Sub cmdOutLink_Click(sender As Object, e As EventArgs) Handles cmdOutLink.Click
        Try
            If Me.cmbLay.Text = String.Empty Then
                Dim MessageBox As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If

            Dim NameResult As String
            Dim exist As Boolean
            Dim Dir As Boolean
            Dim GeoFileItem As GeoCore.GeoFileItem
            Dim dlg As GeoCore.Tools.ValbeLix

            dlg = New GeoCore.Tools.ValbeLix
            Dim fileFullname As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(fileFullname)
            dlg.Filter = AddressOf AttributeFilter
            GeoFileItem = dlg.Save()

            If GeoFileItem IsNot Nothing Then

                If GeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    NameResult = GeoFileItem.FullFileName & App.StringTable.Lookup(5310) & GeoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = GeoFileItem.FullFileName
                Else
                    NameResult = GeoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(GeoFileItem.FullFileName)
                End If

                exist = App.PathValidator.IsValidPath(NameResult, App.StringTable.Lookup(1586))
                If exist Then
                    Dir = App.LayerService.IsLayerFileValid(NameResult)
                    If Dir = False Then
                        Dim MessageBox As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & NameResult, MsgBoxStyle.OkOnly)
                        NameResult = String.Empty
                    End If
                End If
            Else
                NameResult = String.Empty
            End If

            Dim TempFile As String = App.LayerService.BuildResultPath(NameResult)
            Me.txtDupResult.Text = TempFile

            Me.ValidateInput()

        Catch ex As Exception

            Dim MessageBox As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Me.txtDupResult.Text = String.Empty

        End Try
    End Sub

    Private Sub txtDupResult_TextChanged(sender As Object, e As EventArgs) Handles txtDupResult.TextChanged

    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        ' e.Handled takes the result of FilterKeyChar, so a key it reports as handled never
        ' reaches the text box.
        e.Handled = App.NativeMethods.FilterKeyChar(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        Me.ValidateInput()
    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the current layer. The items and text are cleared first, so
    ''' fields from an earlier layer do not remain; if GetFieldNamesList returns Nothing the combo
    ''' stays empty. An empty layer text returns before clearing, leaving the previous list in
    ''' place.
    ''' </summary>
    Private Sub FillFields()
        Dim lay As String = Me.cmbLay.Text
        If lay.Length = 0 Then Return

        Me.cmbFields.Items.Clear()
        Me.cmbFields.Text = ""

        Dim fields As List(Of String) = App.FieldService.GetFieldNamesList(lay, App.StringTable.Lookup(8183), True)
        If fields Is Nothing Then Return

        For Each fieldName As String In fields
            Me.cmbFields.Items.Add(fieldName)
        Next
    End Sub

    ''' <summary>
    ''' Overwrites the tolerance box with the layer's default, but only for a non-blank layer that
    ''' passes IsValidPath; otherwise the current text is kept. It runs on every layer change as
    ''' well as from the reset button, so a typed tolerance is replaced when the layer changes.
    ''' </summary>
    Private Sub ResetTolerance()
        Dim lay As String = Me.cmbLay.Text

        If Trim(lay).Length = 0 Then
            Return
        End If

        Dim FileName As String = lay
        Dim c As Boolean = App.PathValidator.IsValidPath(FileName, App.StringTable.Lookup(1586))
        If c = False Then
            Return
        End If

        Me.txtTolerance.Text = App.LayerService.GetDefaultFuzzyTolerance(lay).ToString

    End Sub

    Private Sub cmbResetFuzzy_Click(sender As Object, e As EventArgs) Handles cmbResetFuzzy.Click

        Me.ResetTolerance()

    End Sub
End Class
