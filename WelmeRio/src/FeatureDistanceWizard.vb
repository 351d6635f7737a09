' Drives a form that gathers an input layer, an output path and a positive distance tolerance,
' then runs the closest-feature-distance operation and reports the outcome in the shared result
' dialog. The constructor loads a help page, fills the allowed geometry set and then the layer
' list. Each edit to the layer combo, result box or tolerance box runs configCommands, which
' enables Finish only after every check passes. The last folders used in the open and save dialogs
' are kept in AppGlobals.Settings, so later dialogs start there.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App
Imports System.IO

Public Class FeatureDistanceWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up suffix; the constructor uses it to build the
    ''' file URL for the help browser.
    ''' </summary>
    Dim appExePath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sourcePath As String = "file:///" & appExePath & StringTable.Lookup(50071)

        Me.helpBrowser.Navigate(sourcePath)

        ' geoSet must be filled before loadDialog runs, because loadDialog passes it to
        ' LayerService.LoadLayers to choose which layers to list.
        geoSet = New List(Of GeoCore.GeoType)
        geoSet.Add(GeoCore.GeoType.Point)
        geoSet.Add(GeoCore.GeoType.Polyline)
        geoSet.Add(GeoCore.GeoType.Polygon)
        geoSet.Add(GeoCore.GeoType.Text)

        labMessage.Text = ""
        loadDialog()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dsName As String
            Dim geoItem As GeoCore.GeoFileItem

            Dim dlg As ValbeLix
            Dim dlgType As Windows.Forms.DialogResult
            Dim setPath As String

            dlg = New ValbeLix()
            setPath = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(setPath)

            dlg.Filter = AddressOf IsInputItem
            dlgType = dlg.ShowDialog()

            ' A dialog that returns no item, for example on cancel, leaves the combo and settings
            ' unchanged.
            geoItem = dlg.GeoFileItem
            If geoItem Is Nothing Then
                Return
            End If

            dsName = geoItem.FullFeatureName

            ' A shapefile item remembers its full file name as the next start path; other kinds
            ' remember only the containing directory.
            If geoItem.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' Adding and selecting the name changes cmbLay.Text, which also fires
            ' cmbLay_TextChanged, so configCommands may run twice.
            cmbLay.Items.Add(dsName)
            Dim idx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idx

            configCommands()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsInputItem(item As FileItem) As Boolean
        ' Accepts the same four geometry types that the constructor puts in geoSet.
        Return (item.GeoItem.GeoType = GeoType.Point) Or (item.GeoItem.GeoType = GeoType.Polyline) Or (item.GeoItem.GeoType = GeoType.Polygon) Or (item.GeoItem.GeoType = GeoType.Text)
    End Function

    Private Function IsOutputItem(item As FileItem) As Boolean
        ' Only shapefile or CSV targets are offered as outputs.
        Return (item.GeoItem.FileType = GeoFileType.Shapefile) Or (item.GeoItem.FileType = GeoFileType.CSV)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            If cmbLay.Text = String.Empty Then
                Dim mb As MsgBoxResult = MsgBox("Please select an input data source", , "User select")
                Return
            End If

            Dim resPath As String
            Dim dlg As ValbeLix
            Dim outItem As GeoCore.GeoFileItem
            Dim outPath As String
            Dim accept As Boolean
            Dim isExists As Boolean

            dlg = New ValbeLix()
            outPath = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(outPath)

            dlg.Filter = AddressOf IsOutputItem

            outItem = dlg.Save()
            If Not outItem Is Nothing Then
                If outItem.FileType = GeoFileType.Shapefile Then
                    ' For a shapefile, the result path is the file name, a looked-up separator and
                    ' the layer name.
                    resPath = outItem.FullFileName & StringTable.Lookup(5310) & outItem.LayerName
                    AppGlobals.Settings.outputDialogPath = outItem.FullFileName
                Else
                    resPath = outItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(outItem.FullFileName)
                End If

                isExists = PathValidator.IsValidPath(resPath, "Text file")

                ' A path that passes validation must also hold a valid layer file; otherwise the
                ' user is told and the path is emptied.
                If isExists Then
                    accept = LayerService.IsLayerFileValid(resPath)
                    If Not accept Then
                        MsgBox("User pass to define an valid output shape file: " & resPath)
                        resPath = String.Empty
                    End If
                End If

            Else
                resPath = String.Empty
            End If

            ' BuildResultPath is also called with an empty path, after a cancel or a rejected
            ' layer file.
            Dim result As String = LayerService.BuildResultPath(resPath)

            txtResult.Text = result
            configCommands()
        Catch ex As Exception
            Dim mb As MsgBoxResult = MsgBox(ex.Message)
            ' Any failure clears the result box, which through txtResult_TextChanged disables
            ' Finish again.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim run As CYVOVOOutRun = New CYVOVOOutRun(True, "CreateTexiband")

        Dim inputName As String = cmbLay.Text
        Dim outputName As String = txtResult.Text
        ' No parse check is done here; Finish is enabled only after configCommands has found the
        ' text numeric and above zero.
        Dim toleranceDistance As Double = Convert.ToDouble(txtTolerance.Text)

        Dim numFeatures As Integer = run.ClosestFeatureDistance(inputName, outputName, toleranceDistance)

        ' A return of 0 is the success branch: the output path is saved. Any other count clears
        ' the stored result path.
        If numFeatures = 0 Then
            ResultStore.SaveResultPath(outputName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Successful create output point layer"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Can not create output point layer"
        End If

        ' Places the result dialog at the wizard's top-left corner and gives it the wizard's
        ' owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner

        Dim dlg As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' The wizard closes and disposes only after the modal result dialog is dismissed.
        Close()
        Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        configCommands()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        configCommands()
    End Sub

    Private geoSet As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets labMessage and
    ''' disables Finish: input not blank, input path valid, result path not blank, tolerance numeric
    ''' and above 0.0. For tolerance "0", IsNumeric passes but 0.0 &lt;= 0.0 fails. For "abc",
    ''' IsNumeric fails. Both give the same message.
    ''' </summary>
    Private Sub configCommands()

        Dim dataset As String = cmbLay.Text
        If Trim(dataset).Length = 0 Then
            labMessage.Text = "Please enter an input dataset"
            cmdFinish.Enabled = False
            Return
        End If
        Dim resPath As String = txtResult.Text

        Dim isExists As Boolean = PathValidator.IsValidPath(dataset, "Text file")
        If Not isExists Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If

        If Trim(resPath).Length = 0 Then
            labMessage.Text = "Please enter a result point path"
            cmdFinish.Enabled = False
            Return
        Else
            ' The units label is refreshed only once both paths are present, before the tolerance
            ' is checked.
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(dataset)
            If IsNumeric(Trim(txtTolerance.Text)) Then
                Dim value As Double = Convert.ToDouble(Trim(txtTolerance.Text))
                If value <= 0.0 Then
                    labMessage.Text = "Distance tolerance must be greater than 0.0"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Distance tolerance must be greater than 0.0"
                cmdFinish.Enabled = False
                Exit Sub
            End If

            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub

    Private Sub loadDialog()
        ' The Collection is indexed from 1, so the loop below runs from 1 to Count.
        Dim geoItems As New Collection

        Try
            geoItems = LayerService.LoadLayers(geoSet)
            If geoItems Is Nothing Then
                Return
            End If
            If geoItems.Count <= 0 Then
                Return
            End If

            Dim cnt As Integer = geoItems.Count
            Dim i As Integer
            For i = 1 To cnt
                cmbLay.Items.Add(geoItems(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tx As TextBox = sender
        Dim key As Char = e.KeyChar
        ' Setting e.Handled to True stops the typed character from reaching the text box.
        e.Handled = NativeMethods.FilterKeyChar(tx, key, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        configCommands()
    End Sub
End Class
