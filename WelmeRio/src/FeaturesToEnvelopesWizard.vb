' Runs a wizard that takes an input polyline or polygon layer, an output destination and a
' tolerance, runs the features-to-envelopes operation, and reports the outcome in the shared
' result dialog. The constructor fills the layer list. The two browse buttons set the input and
' output, and remember their folders in AppGlobals.Settings. Every text change goes through
' checkEnabled, which decides whether Finish is enabled. Finish validates the input, parses the
' tolerance, runs the operation, records or clears the result path, shows the result dialog and
' closes the wizard.
Imports GeoCore
Imports GeoCore.Tools
Imports GeoCore.EtField
Imports GeoCore.Geo
Imports AlneRix
Imports App

Public Class FeaturesToEnvelopesWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so the workspace must be available when
    ''' the form is created.
    ''' </summary>
    Private HelpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & "\HelpFiles\Features_to_Envelopes.html"
    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers, so the combo box is prefilled only with
    ''' matching layers.
    ''' </summary>
    Private _validGeoType As List(Of GeoType)

    Sub New()
        InitializeComponent()
        Dim mUrl As String = "file://" & HelpFileName & StringTable.Lookup(80074)
        helpBrowser.Navigate(mUrl)

        _validGeoType = New List(Of GeoType)
        _validGeoType.Add(GeoType.Polyline)
        _validGeoType.Add(GeoType.Polygon)
        _validGeoType.Add(GeoType.Polygon)

        ' The constructor never calls checkEnabled, so the message stays empty until the first
        ' text change runs it.
        Me.labMessage.Text = ""

        Call FillGeoLayers()

    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try

            Dim dia As New ValbeLix()
            Dim optionsPath As String = AppGlobals.Settings.inputDialogPath
            dia.SetPath(optionsPath)
            ' The filter limits the browse dialog to items whose geometry is a polyline or a
            ' polygon.
            dia.Filter = AddressOf validInputFileOrLayer

            Dim res = dia.ShowDialog()

            Dim fileItem = dia.GeoFileItem

            ' A cancelled dialog leaves no file item, and the current selection is kept.
            If fileItem Is Nothing Then
                Exit Sub
            End If

            Dim layerName As String = fileItem.FullFeatureName

            ' A shapefile's full file name is remembered as the next start path; for other file
            ' types its containing directory is remembered.
            If fileItem.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
            End If

            ' The layer is appended even if it is already listed. Setting SelectedIndex changes
            ' the text, which already runs checkEnabled through TextChanged.
            cmbLay.Items.Add(layerName)
            Dim ind As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ind

            checkEnabled()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Because Or does not short-circuit, every comparison is evaluated, and item.GeoItem must not
    ''' be Nothing.
    ''' </summary>
    Private Function validInputFileOrLayer(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline Or item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Function validOutputFile(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Shapefile Or item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                Dim mmsgboxres As MsgBoxResult = MsgBox("There is no input data specified!", , "Execution error!")
                Exit Sub
            End If

            Dim dia As New ValbeLix()
            Dim optionsPath As String = AppGlobals.Settings.outputDialogPath
            dia.SetPath(optionsPath)
            dia.Filter = AddressOf validOutputFile
            Dim fileItem As GeoFileItem = dia.Save()

            Dim path As String
            ' A cancelled dialog, or a destination the layer check rejects, leaves path empty, and
            ' it still goes to BuildResultPath.
            If fileItem IsNot Nothing Then
                If fileItem.FileType = GeoFileType.FileGDB Then
                    ' For a geodatabase, FullFileName is the container and the layer name is
                    ' appended to it. The container itself is remembered for the next dialog.
                    path = fileItem.FullFileName & "\" & fileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    path = fileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
                End If

                Dim isFile As Boolean = PathValidator.IsValidPath(path, StringTable.Lookup(1586))

                If isFile Then
                    ' The layer check runs only when the path validator accepts the path; on
                    ' failure the path is reported and cleared.
                    Dim mIsValid As Boolean = LayerService.IsLayerFileValid(path)
                    If Not mIsValid Then
                        Dim mMsgBoxres As MsgBoxResult = MsgBox("Destination feature " + path)
                        path = String.Empty
                    End If
                End If

            Else
                path = String.Empty
            End If

            Dim resultPath As String = LayerService.BuildResultPath(path)
            txtResult.Text = resultPath

            checkEnabled()

        Catch ex As Exception
            ' Clearing the result text raises TextChanged, so checkEnabled runs again and disables
            ' Finish.
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        ' The run object is created before any validation, so it exists even when the handler
        ' leaves early.
        Dim outRun = New CYVOVOOutRun(True, "FEATURES_TO_ENVELOPES")

        Dim inLayerName As String = Me.cmbLay.Text
        Dim outgeomName As String = Me.txtResult.Text
        Dim errRes As String = ""

        ' A failed layer check is shown in the shared result dialog over the wizard, after which
        ' the wizard is closed and disposed without running.
        If Not InputValidator.CheckLayerSelection(inLayerName, errRes, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errRes
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' The text is parsed with the current culture. Empty or non-numeric text is reported
        ' and the handler returns without running.
        Dim tolerance As Double
        If Not Double.TryParse(txtTolerance.Text, tolerance) Then
            MsgBox("Tolerance is not a valid number!", , "Execution error!")
            ' Unlike a failed layer check, a bad tolerance leaves the wizard open so it can be
            ' corrected.
            Exit Sub
        End If

        Dim res_one As Integer = outRun.FeaturesToEnvelopes(inLayerName, outgeomName, tolerance)
        ' A return value of zero is treated as success and saves the output path; any other value
        ' clears ResultStore.ResultPath.
        If res_one = 0 Then
            ResultStore.SaveResultPath(outgeomName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Features to Envelopes wizard is not run!"
        End If

        ' The shared dialog opens modally at the wizard's top-left corner with the same owner; the
        ' wizard is closed and disposed only after it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Unlike the Finish handler, Close is called here without an explicit Dispose.
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        checkEnabled()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkEnabled()
    End Sub

    ''' <summary>
    ''' The checks run in order: the input must not be blank, then it must pass the path validator,
    ''' then the result must not be blank. For example, a valid input with a blank result shows
    ''' "Result is not specified!" and leaves Finish disabled.
    ''' </summary>
    Private Sub checkEnabled()

        Dim path As String = cmbLay.Text
        If Trim(path).Length = 0 Then
            labMessage.Text = "Input data is not specified"
            cmdFinish.Enabled = False
        Else
            Dim mresFile As String = txtResult.Text
            Dim isFile As Boolean = PathValidator.IsValidPath(path, StringTable.Lookup(1586))

            If Not isFile Then
                labMessage.Text = "Input data is not a valid feature class"
                cmdFinish.Enabled = False
            Else
                If Trim(mresFile).Length = 0 Then
                    labMessage.Text = "Result is not specified!"
                    cmdFinish.Enabled = False
                Else
                    ' The units label is refreshed from the input layer's spatial reference only
                    ' when every check passes.
                    lblUnits.Text = LayerService.GetLayerSrefLinearUnits(path)
                    labMessage.Text = ""
                    cmdFinish.Enabled = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The loop runs from 1 to Count because a VB Collection is one-based; a Nothing return leaves
    ''' the combo box unchanged.
    ''' </summary>
    Private Sub FillGeoLayers()
        Dim linCol As New Collection
        Try

            linCol = LayerService.LoadLayers(_validGeoType)

            If linCol Is Nothing Then Exit Sub

            If linCol.Count > 0 Then
                For i As Integer = 1 To linCol.Count
                    cmbLay.Items.Add(linCol.Item(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBox As TextBox = DirectCast(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' Setting Handled to True in KeyPress drops the typed character, so the filter's return
        ' value decides what reaches the box.
        e.Handled = NativeMethods.FilterKeyChar(txtBox, ch, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' checkEnabled does not look at the tolerance; the tolerance is only parsed when Finish is
        ' clicked.
        checkEnabled()
    End Sub

End Class
