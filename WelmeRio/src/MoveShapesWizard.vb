''' <summary>
''' A form that collects an input layer, an output location and an X/Y offset, then runs a shape
''' move and reports the outcome. Construction loads the help page and fills the layer combo with
''' layers of the accepted geometry types, and the two browse buttons set paths while remembering
''' the last-used dialog locations in app settings. Every change to the layer combo, result box or
''' either offset box reruns CheckInput, which enables Finish only when all checks pass. Finish
''' calls MoveShapes, records or clears the result path, shows the shared result dialog over this
''' form, then closes and disposes the form.
''' </summary>
Public Class MoveShapesWizard
    Dim helpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & "\HTML\MoveShapes.html"
    ''' <summary>
    ''' Geometry types accepted as input; InputLayerFilter repeats the same four types, so the combo
    ''' list and the browse dialog agree only while both are kept in step.
    ''' </summary>
    Dim geoList As List(Of GeoCore.GeoType)

    Public Sub New()
        InitializeComponent()
        ' The string-table text is appended directly after the file path to form the navigated
        ' URL.
        Dim webPath As String = "file://" & helpFileName & App.StringTable.Lookup(54627)
        helpBrowser.Navigate(webPath)
        geoList = New List(Of GeoCore.GeoType)
        geoList.Add(GeoCore.GeoType.Polygon)
        geoList.Add(GeoCore.GeoType.Polyline)
        geoList.Add(GeoCore.GeoType.Point)
        geoList.Add(GeoCore.GeoType.Text)
        labMessage.Text = ""
        ' Must run after geoList is filled, because LoadLayers receives that list.
        InitInputLayerList()
    End Sub
    Private Sub InitInputLayerList()
        Dim layerNames As New Collection
        Try
            ' The returned Collection is 1-based, hence the loop from 1 to Count; any exception is
            ' shown and the combo keeps whatever items were added before it.
            layerNames = App.LayerService.LoadLayers(geoList)
            If layerNames IsNot Nothing Then
                If layerNames.Count > 0 Then
                    For n = 1 To layerNames.Count
                        cmbLay.Items.Add(layerNames.Item(n))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "Select layer"
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim geo As GeoCore.GeoFileItem
            Dim et As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            et.SetPath(dialogPath)
            et.Filter = AddressOf InputLayerFilter

            ' The dialog's return value is not checked; a cancel is detected by GeoFileItem coming
            ' back as Nothing.
            et.ShowDialog()
            geo = et.GeoFileItem
            If geo Is Nothing Then Exit Sub

            Dim layerName As String = geo.FullFeatureName

            ' MapInfo picks remember the full file name, other types only the folder, so
            ' C:\data\roads.shp would store C:\data.
            If geo.FileType = GeoCore.GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = geo.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geo.FullFileName)
            End If

            ' The picked layer is always appended, so browsing the same layer twice lists it
            ' twice; selecting the new last item makes it the current input.
            cmbLay.Items.Add(layerName)
            Dim n As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = n
            CheckInput()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

    End Sub
    Private Function InputLayerFilter(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        ' True only for the four geometry types also held in geoList; every other type is hidden
        ' in the browse dialog.
        InputLayerFilter = (fi.GeoItem.GeoType = GeoCore.GeoType.Polygon Or
                            fi.GeoItem.GeoType = GeoCore.GeoType.Polyline Or
                            fi.GeoItem.GeoType = GeoCore.GeoType.Point Or
                            fi.GeoItem.GeoType = GeoCore.GeoType.Text)
    End Function

    Private Function ResultLayerFilter(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        ' Limits the save dialog to MapInfo or file geodatabase targets.
        ResultLayerFilter = (fi.GeoItem.FileType = GeoCore.GeoFileType.MapInfo Or fi.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)
    End Function
#End Region

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be chosen until the input combo has text.
            If cmbLay.Text = String.Empty Then
                Dim Result = MsgBox("Input layer is not specified", MsgBoxStyle.OkOnly, "")
                Exit Sub
            End If

            Dim geo As GeoCore.GeoFileItem
            Dim et As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            et.SetPath(dialogPath)
            et.Filter = AddressOf ResultLayerFilter
            geo = et.Save()

            Dim layerName As String
            If geo IsNot Nothing Then
                ' Geodatabase outputs are named by feature name (the layer inside), other types by file name.
                If geo.FileType = GeoCore.GeoFileType.FileGDB Then
                    layerName = geo.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geo.FullFileName
                Else
                    layerName = geo.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geo.FullFileName)
                End If
                ' A name that fails IsValidPath is kept unchanged; only a valid path whose layer
                ' file fails IsLayerFileValid is cleared.
                Dim pathInfo As String = App.StringTable.Lookup(1586)
                If App.PathValidator.IsValidPath(layerName, pathInfo) Then
                    If Not App.LayerService.IsLayerFileValid(layerName) Then
                        MsgBox("Smth goes wrong." & vbNewLine & "Layer is invalid: " & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' Even an empty name (cancel or invalid layer) passes through BuildResultPath; writing
            ' txtResult also fires its TextChanged revalidation.
            Dim units As String = App.LayerService.BuildResultPath(layerName)
            txtResult.Text = units
            CheckInput()
        Catch ex As Exception
            ' On any error the result box is emptied, which keeps Finish disabled.
            Dim Result = MsgBox(ex.Message)
            txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub

#Region "Finish"
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, "Move shapes")
        Dim inp As String = cmbLay.Text
        Dim outp As String = txtResult.Text
        Dim dx, dy As Double

        ' Non-numeric text becomes 0; the implicit String-to-Double conversion and IsNumeric both
        ' follow the current culture's number format.
        If IsNumeric(txtDX.Text) Then
            dx = txtDX.Text
        Else
            dx = 0
        End If
        If IsNumeric(txtDY.Text) Then
            dy = txtDY.Text
        Else
            dy = 0
        End If
        Dim res As Integer = outRun.MoveShapes(inp, outp, dx, dy)

        ' A return of 0 is treated as success; any other value clears the stored result path.
        If res = 0 Then
            App.ResultStore.SaveResultPath(outp)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Smth goes wrong"
        End If

        ' ResultDialog is a shared form instance, placed at this wizard's top-left corner with the
        ' same owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' ShowDialog blocks, so the wizard closes only after the result dialog is dismissed.
        Me.Close()
        Me.Dispose()
    End Sub
#End Region


    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        CheckInput()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        CheckInput()
    End Sub

#Region "Checking the input"
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets the message and
    ''' disables Finish; only a full pass clears the message and enables it.
    ''' </summary>
    Private Sub CheckInput()

        Dim resultName As String
        Dim inputName As String

        resultName = cmbLay.Text
        If Trim(resultName).Length = 0 Then
            labMessage.Text = "Output layer is not defined"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim pathInfo As String = App.StringTable.Lookup(1586)
        If Not App.PathValidator.IsValidPath(resultName, pathInfo) Then
            labMessage.Text = "Output layer is invalid"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed as soon as the combo name validates, before the remaining
        ' checks run.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(resultName)

        inputName = txtResult.Text
        If Trim(inputName).Length = 0 Then
            labMessage.Text = "Input layer is not specified"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(txtDX.Text).Length = 0 Or Trim(txtDY.Text).Length = 0 Then
            labMessage.Text = "Offset vaules are not specified"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' OrElse keeps CDbl away from non-numeric text, and Finish is blocked only when both
        ' offsets are zero or non-numeric: "0" with "3" passes, "0" with "abc" fails.
        If (Not IsNumeric(txtDX.Text) OrElse CDbl(txtDX.Text) = 0) And (Not IsNumeric(txtDY.Text) OrElse CDbl(txtDY.Text) = 0) Then
            labMessage.Text = "Offset vaules are zero"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
#End Region

    Private Sub txtDX_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDX.TextChanged
        CheckInput()
    End Sub

    Private Sub txtOffset_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtDX.KeyPress, txtDY.KeyPress
        Dim tb As System.Windows.Forms.TextBox = sender
        Dim kc As Char = e.KeyChar
        ' Shared by both offset boxes; a True result from FilterKeyChar marks the key handled, so
        ' that character is not entered.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, kc, False)
    End Sub

    ''' <summary>
    ''' Only DY is wired here; DX has its own handler, and both simply revalidate.
    ''' </summary>
    Private Sub txtOffset_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDY.TextChanged
        CheckInput()
    End Sub
End Class
