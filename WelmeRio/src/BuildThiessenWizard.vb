''' <summary>
''' Collects an input point or polyline layer, an output location, a tolerance and an attribute
''' flag, then runs AlneRix.CYVOVOOutRun.BuildThiessen and reports the outcome in the shared result
''' dialog. The constructor loads a help page and fills the layer combo box from App.LayerService,
''' using the geometry types in lstFT. The two browse buttons add an input layer or pick a result
''' path, and each remembers the last location in the application settings. Every change to the
''' layer, result or tolerance text runs CheckInput, which enables Finish only when both layer and
''' result are filled and the input path is valid. Finish checks the layer selection, runs the
''' build, stores the result path when it returns 0, and then closes the form.
''' </summary>
Public Class BuildThiessenWizard


    ''' <summary>
    ''' The field initializer runs before the constructor body, so App.AppContext.Workspace.Info
    ''' must already be set when the wizard is created.
    ''' </summary>
    Private _vectorHelpPath As String = App.AppContext.Workspace.Info.DirectoryPath + "\html\Thiessen\ThiessenBuilding.htm"
    ''' <summary>
    ''' Geometry types passed to LoadLayers; they match the types that InputLayerFilter accepts in
    ''' the browse dialog.
    ''' </summary>
    Private lstFT As List(Of GeoCore.GeoType)

Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' The help URL joins the local page to a string-table suffix, and the browser navigates to
        ' it only once, at construction.
        Dim helpPath As String = "file:///" + _vectorHelpPath + App.StringTable.Lookup(49946)

        ' Add any initialization after the InitializeComponent() call.
        helpBrowser.Navigate(helpPath)
        lstFT = New List(Of GeoCore.GeoType)
        lstFT.Add(GeoCore.GeoType.Point)
        lstFT.Add(GeoCore.GeoType.Multipoint)
        lstFT.Add(GeoCore.GeoType.Polyline)
        lstFT.Add(GeoCore.GeoType.Polyline)
        ' Starts blank until CheckInput writes a prompt or clears it.
        labMessage.Text = ""
        AddLayers()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            Dim fileItem As GeoCore.GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogPath)
            ' The dialog lists only items whose geometry InputLayerFilter accepts.
            dlg.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf InputLayerFilter)
            dlg.ShowDialog()
            fileItem = dlg.GeoFileItem
            ' Cancelling leaves fileItem as Nothing, so the combo box and settings stay untouched.
            If fileItem Is Nothing Then
                Return
            End If
            layerName = fileItem.FullFeatureName
            ' For a file geodatabase the remembered path is the geodatabase itself, so the next
            ' browse opens inside it; for any other type it is the containing folder.
            If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)
            End If
            ' Items.Add does not check for an existing entry, so picking the same layer twice
            ' lists it twice; the new entry becomes the current input.
            LayerComboBox.Items.Add(layerName)
            LayerComboBox.SelectedIndex = LayerComboBox.Items.Count - 1
            CheckInput()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function InputLayerFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point Or item.GeoItem.GeoType = GeoCore.GeoType.Multipoint Or item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    Private Function OutputLayerFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be chosen before an output is picked; otherwise a message is
            ' shown and nothing changes.
            If LayerComboBox.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If
            Dim resultPath As String
            Dim isValidFile As Boolean, isValidPath As Boolean
            Dim fileItem As GeoCore.GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dialogPath)
            dlg.Filter = New Predicate(Of GeoCore.Tools.FileItem)(AddressOf OutputLayerFilter)
            fileItem = dlg.Save()
            If fileItem IsNot Nothing Then
                If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase result is the geodatabase path and the layer name, joined by a
                    ' string-table separator.
                    resultPath = fileItem.FullFileName + App.StringTable.Lookup(5310) + fileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    resultPath = fileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)
                End If
                ' Only a valid path is tested with IsLayerFileValid, and a failing file clears
                ' resultPath after a message; an invalid path is passed on unchanged.
                isValidPath = App.PathValidator.IsValidPath(resultPath, App.StringTable.Lookup(1586))
                If isValidPath Then
                    isValidFile = App.LayerService.IsLayerFileValid(resultPath)
                    If Not isValidFile Then
                        MsgBox(App.StringTable.Lookup(45431) + resultPath)
                        resultPath = String.Empty
                    End If
                End If
            Else
                resultPath = String.Empty
            End If
            ' Cancelling passes an empty string to BuildResultPath; the explicit CheckInput call
            ' also covers the case where the text is unchanged and TextChanged does not fire.
            txtResult.Text = App.LayerService.BuildResultPath(resultPath)
            CheckInput()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inputLayer As String = LayerComboBox.Text
        Dim resultLayer As String = txtResult.Text
        Dim message As String = ""
        ' When the check fails, its message is shown in the shared dialog, and the wizard closes
        ' and is disposed without building anything.
        If Not App.InputValidator.CheckLayerSelection(inputLayer, message, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
        Else
            Dim tolerance As Double
            ' Non-numeric text, including an empty box, gives a tolerance of 0; "12.5" gives 12.5.
            If IsNumeric(txtTolerance.Text) Then
                tolerance = Convert.ToDouble(txtTolerance.Text)
            Else
                tolerance = 0
            End If
            Dim copyAttributes As Boolean = chkAttributes.Checked
            Dim result As Integer = outRun.BuildThiessen(inputLayer, resultLayer, tolerance, copyAttributes)
            ' Only 0 counts as success and saves the result path; any other code clears
            ' ResultStore.ResultPath.
            If result = 0 Then
                App.ResultStore.SaveResultPath(resultLayer)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If
            ' The dialog opens modally at the wizard's top-left corner, owned by the wizard's
            ' owner, before the wizard closes.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayerComboBox.SelectedIndexChanged
    End Sub

    Private Sub LayerComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LayerComboBox.TextChanged
        CheckInput()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        CheckInput()
    End Sub

    ''' <summary>
    ''' The checks run in order: an empty input, then an invalid input path, then an empty result,
    ''' each disabling Finish with its own message. Trim makes whitespace-only text count as empty,
    ''' and the result path itself is not validated here.
    ''' </summary>
    Private Sub CheckInput()
        Dim inputLayer As String = LayerComboBox.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
        Else
            Dim resultLayer As String = txtResult.Text
            If Not App.PathValidator.IsValidPath(inputLayer, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(45737)
                cmdFinish.Enabled = False
            ElseIf Trim(resultLayer).Length = 0 Then
                labMessage.Text = App.StringTable.Lookup(45796)
                cmdFinish.Enabled = False
            Else
                ' The units label is refreshed from the input layer's spatial reference each time
                ' all checks pass.
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputLayer)
                labMessage.Text = ""
                cmdFinish.Enabled = True
            End If
        End If
    End Sub

    Private Sub AddLayers()
        Dim layers As New Collection()
        Try
            layers = App.LayerService.LoadLayers(lstFT)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    ' The VB Collection is 1-based, hence the loop from 1 to Count. A Nothing or
                    ' empty result leaves the combo box as it was.
                    For i As Integer = 1 To layers.Count
                        LayerComboBox.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            ' A load failure is shown and swallowed, so the wizard still opens with an empty list.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim textBox As TextBox = CType(sender, TextBox)
        ' Setting Handled to the filter's result drops any keystroke that FilterKeyChar rejects.
        e.Handled = App.NativeMethods.FilterKeyChar(textBox, e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        ' The tolerance is not checked in CheckInput; rerunning it only refreshes the message, the
        ' units label and the Finish state.
        CheckInput()
    End Sub

End Class
