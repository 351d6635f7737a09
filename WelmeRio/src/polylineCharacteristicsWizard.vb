' Collects a polyline input layer, an output target, a subdivision count and a fraction flag, then
' runs the polyline characteristics computation and reports the outcome in the shared result
' dialog. The layer combo is filled at construction from the layer service, limited to polylines.
' More layers can be appended through a file dialog, and the output path comes from a save dialog.
' Each edit to the layer or result text reruns DoChecks, which alone enables the finish button, so
' the computation can start only after both fields pass validation.
Imports GeoCore

Public Class PolylineCharacteristicsWizard
    ''' <summary>
    ''' Built in a field initializer, so the workspace directory is read when the form is created,
    ''' before the constructor body runs.
    ''' </summary>
    Private helpPage As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types handed to LoadLayers; it only ever holds Polyline.
    ''' </summary>
    Private filterTyp As List(Of GeoType)
    Sub New()
        InitializeComponent()

        ' The help address wraps helpPage between two looked-up strings before the embedded
        ' browser opens it.
        Dim hlp As String = App.StringTable.Lookup(26263) + helpPage + App.StringTable.Lookup(101435)
        helpBrowser.Navigate(hlp)

        filterTyp = New List(Of GeoType)
        filterTyp.Add(GeoType.Polyline)

        labMessage.Text = ""
        cmbLin.Items.Add(App.StringTable.Lookup(13307))
        cmbLin.Items.Add(App.StringTable.Lookup(13313))
        cmbLin.Items.Add(App.StringTable.Lookup(13316))
        cmbLin.Items.Add(App.StringTable.Lookup(13301))
        cmbLin.Items.Add(App.StringTable.Lookup(13310))
        ' cmdFinish_Click passes CInt of this text as the subdivision count, so a default is set
        ' here rather than leaving the combo blank.
        cmbLin.Text = App.StringTable.Lookup(13307)

        FillLayerCombo()

    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dlgF As New Tools.ValbeLix
            With dlgF
                Dim pth = App.AppGlobals.Settings.inputDialogPath
                .SetPath(pth)
                .Filter = AddressOf FilterLineFeature
                Dim result As DialogResult = .ShowDialog()
                Dim fItem = .GeoFileItem
                ' If the dialog yields no item, the combo and the saved dialog path stay
                ' unchanged.
                If fItem Is Nothing Then Exit Sub
                Dim inName = fItem.FullFeatureName
                ' For a GeoPackage the package file itself is remembered as the next start path;
                ' for other file types only the containing folder is remembered.
                If fItem.FileType = GeoFileType.GeoPackage Then
                    App.AppGlobals.Settings.inputDialogPath = fItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fItem.FullFileName)
                End If

                ' The name is appended even if already listed. Selecting it changes the text,
                ' which also reaches DoChecks through cmbLay_TextChanged.
                cmbLay.Items.Add(inName)
                Dim iLay = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = iLay
                DoChecks()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterLineFeature(fi As Tools.FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Polyline
    End Function
    ''' <summary>
    ''' Output filter: only GeoPackage or Shapefile items are offered.
    ''' </summary>
    Private Function FilterOutput(fi As Tools.FileItem) As Boolean
        Return (fi.GeoItem.FileType = GeoFileType.GeoPackage Or fi.GeoItem.FileType = GeoFileType.Shapefile)
    End Function
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen once an input layer is named.
            If cmbLay.Text = String.Empty Then
                Dim mez As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), vbOKOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim outFeatureName As String
            Dim retVal As String
            Dim dlgF As New Tools.ValbeLix
            With dlgF
                Dim pth = App.AppGlobals.Settings.outputDialogPath
                .SetPath(pth)
                .Filter = AddressOf FilterOutput
                Dim fi = .Save()
                If fi IsNot Nothing Then
                    If fi.FileType = GeoFileType.GeoPackage Then
                        ' For a GeoPackage, the output name is the package path, a looked-up
                        ' separator and the layer name.
                        outFeatureName = fi.FullFileName + App.StringTable.Lookup(5310) + fi.LayerName
                        App.AppGlobals.Settings.outputDialogPath = fi.FullFileName
                    Else
                        outFeatureName = fi.FullFileName
                        App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
                    End If
                    Dim validPath As Boolean = App.PathValidator.IsValidPath(outFeatureName, App.StringTable.Lookup(1586))
                    If validPath Then
                        Dim gotExists As Boolean = App.LayerService.IsLayerFileValid(outFeatureName)
                        ' A valid path whose layer file fails IsLayerFileValid is reported and
                        ' cleared. An invalid path is kept as entered.
                        If gotExists = False Then
                            Dim mez As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) + outFeatureName)
                            outFeatureName = String.Empty
                        End If
                    End If
                Else
                    outFeatureName = String.Empty
                End If
                ' The returned text becomes txtResult.Text, including for an empty name, and that
                ' change reruns DoChecks.
                retVal = App.LayerService.BuildResultPath(outFeatureName)
                txtResult.Text = retVal

                DoChecks()
            End With
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result on error leaves the finish button disabled.
            txtResult.Text = String.Empty
        End Try

    End Sub
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim cyvoVoTools As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim curvLay As String = cmbLay.Text
        Dim resLay As String = txtResult.Text
        Dim nSubdiv As Integer = CInt(cmbLin.Text)
        Dim useFrac As Boolean = chkFract.Checked
        ' A return code of 0 is treated as success. Any other value clears the stored result path
        ' and shows the failure text.
        Dim ier As Integer = cyvoVoTools.PolylineCharacteristics(curvLay, resLay, nSubdiv, useFrac)
        If ier = 0 Then
            App.ResultStore.SaveResultPath(resLay)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' Manual placement is required for Left and Top to take effect, so the result dialog opens
        ' over this form's position.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ' The result dialog is modal, so this form closes and is disposed only after the user
        ' dismisses it.
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        DoChecks()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        DoChecks()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order: blank layer, invalid layer path, blank result. The first
    ''' failure shows its message and disables finish. The result text is not path-checked here
    ''' because cmdResult_Click already validated it.
    ''' </summary>
    Private Sub DoChecks()
        Dim lName As String = cmbLay.Text
        If Trim(lName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not App.PathValidator.IsValidPath(lName, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim _res As String = txtResult.Text
        If Trim(_res).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub cmbSect_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
    Private Sub cmbSect_TextChanged(sender As Object, e As EventArgs)

    End Sub
    Private Sub txtRes_TextChanged(sender As Object, e As EventArgs)
        DoChecks()
    End Sub
    Private Sub cmbFunc_TextChanged(sender As Object, e As EventArgs)
        DoChecks()
    End Sub

    Private Sub FillLayerCombo()
        ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to Count.
        Dim itms As New Collection
        Try
            itms = App.LayerService.LoadLayers(filterTyp)
            ' A Nothing or empty collection leaves the combo as it was. Exceptions are shown to
            ' the user rather than stopping construction.
            If itms Is Nothing Then Exit Sub
            If itms.Count = 0 Then Exit Sub
            For i = 1 To itms.Count
                cmbLay.Items.Add(itms(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub SearchTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' The sender must be a TextBox, otherwise CType throws. When FilterKeyChar returns True,
        ' the key is suppressed.
        Dim tb As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, keyChar, False)
    End Sub

    ''' <summary>
    ''' Like the other text handlers, this reruns the validation so the finish button tracks the
    ''' current input.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs)
        DoChecks()
    End Sub
End Class
