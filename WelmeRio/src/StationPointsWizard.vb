' Collects an input line layer, an output layer path and a numeric tolerance, then runs
' station-point generation and reports the outcome in a shared result dialog. The constructor
' loads the help page and fills the layer combo with polyline layers. The two browse buttons add
' or set entries and remember the last folder in application settings. Every change to the combo,
' result box or tolerance box reruns CheckInput, which enables Finish only when both layers are
' given and the input path is valid. Finish parses the tolerance, runs the job, records the result
' path when the job returns 0, shows the result dialog, then closes and disposes the form.
Option Strict Off
Option Explicit On

Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Public Class StationPointsWizard
    ''' <summary>
    ''' Built when the field is initialised, before the constructor body runs, from the workspace
    ''' directory.
    ''' </summary>
    Dim _helpPath As String = Global.App.AppContext.Workspace.Info.DirectoryPath & "\ET_StationPoints.html"
    Private _geoTypes As List(Of GeoType)

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim url As String = "html://" & _helpPath & Global.App.StringTable.Lookup(90156)

        helpBrowser.Navigate(url)

        ' Only line layers are offered (the stations are placed along lines), both in the combo
        ' and through LoadLayers.
        _geoTypes = New List(Of GeoType)
        _geoTypes.Add(GeoType.Polyline)

        labMessage.Text = ""
        ' PopulateLayersCombo passes _geoTypes to LoadLayers, so the list must be filled before
        ' this call.
        PopulateLayersCombo()

    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try

            Dim myDlg As Tools.ValbeLix = New Tools.ValbeLix()
            Dim strKeepPath As String = Global.App.AppGlobals.Settings.inputDialogPath
            ' The dialog opens at the folder remembered from the previous input browse.
            myDlg.SetPath(strKeepPath)

            ' The browse dialog lists only line datasets.
            myDlg.Filter = AddressOf CheckInputDataSetTypeGeo

            myDlg.ShowDialog()


            Dim geoFileItem = myDlg.GeoFileItem

            ' When the dialog yields no item, the combo and settings stay unchanged.
            If geoFileItem Is Nothing Then Return

            Dim layerName = geoFileItem.FullFeatureName

            ' For a file geodatabase the remembered path is the geodatabase itself, so the next
            ' browse reopens inside it. Otherwise it is the containing directory.
            If geoFileItem.FileType = GeoFileType.FileGDB Then
                Global.App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                Global.App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If


            Dim index = cmbLay.Items.Add(layerName)
            index = cmbLay.Items.Count - 1
            ' Selecting the last item picks the entry just added. The resulting text change
            ' already raises cmbLay_TextChanged, and CheckInput then validates again.
            cmbLay.SelectedIndex = index

            CheckInput()


        Catch ex As System.Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function CheckInputDataSetTypeGeo(fileItem As FileItem) As Boolean
        Return fileItem.GeoItem.GeoType = GeoType.Polyline
    End Function

    Private Function CheckOutputDataSetType(fileItem As FileItem) As Boolean
        ' Used as the save dialog's filter, so outputs can only be file geodatabases or
        ' shapefiles.
        Return fileItem.GeoItem.FileType = GeoFileType.FileGDB Or fileItem.GeoItem.FileType = GeoFileType.Shapefile
    End Function


    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try

            ' The output is chosen only after an input layer, because CheckInput needs both.
            If cmbLay.Text = String.Empty Then

                MsgBox("Please select input DataSet first", MsgBoxStyle.OkOnly, "Station Points Wizard")
                Return
            End If

            Dim myDlg As Tools.ValbeLix = New Tools.ValbeLix()
            Dim strKeepPath As String = Global.App.AppGlobals.Settings.outputDialogPath

            myDlg.SetPath(strKeepPath)
            myDlg.Filter = AddressOf CheckOutputDataSetType
            Dim geoFileItem = myDlg.Save()

            Dim layerName As String

            If geoFileItem IsNot Nothing Then

                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    ' Geodatabase outputs are addressed as "file\layer".
                    layerName = geoFileItem.FullFileName + Global.App.AppGlobals.LayerSign + geoFileItem.LayerName
                    Global.App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName

                Else
                    layerName = geoFileItem.FullFileName
                    Global.App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If


                ' The overwrite check runs only when the path passes validation. If it fails, the
                ' name is cleared and the result box ends up reflecting an empty name.
                If Global.App.PathValidator.IsValidPath(layerName, Global.App.StringTable.Lookup(1586)) Then
                    Dim isLayerOverwrite = Global.App.LayerService.IsLayerFileValid(layerName)
                    If isLayerOverwrite = False Then
                        MsgBox("Please select another output layer " + layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' BuildResultPath is called even for an empty name. Writing its result into txtResult
            ' raises txtResult_TextChanged as well.
            Dim uniqueName As String = Global.App.LayerService.BuildResultPath(layerName)

            txtResult.Text = uniqueName
            CheckInput()
        Catch ex As System.Exception

            MsgBox(ex.Message)
            ' Clearing the box makes CheckInput disable Finish with the "select an output layer"
            ' message.
            txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click

        Dim StationPoints As CYVOVOOutRun
        StationPoints = New CYVOVOOutRun(True, "StationPointsWizard")

        Dim inputLayerName As String = cmbLay.Text
        Dim outputLayerName As String = txtResult.Text

        Dim tolerance As Double
        ' The tolerance is checked only here, with the current culture's number format; CheckInput
        ' never looks at it.
        If Not Double.TryParse(txtTolerance.Text, tolerance) Then
            MsgBox("Please enter a valid tolerance", MsgBoxStyle.OkOnly, "Station Points Wizard")
            Return
        End If

        Dim errCode = StationPoints.StationPoints(inputLayerName, outputLayerName, tolerance)

        ' The job reports success as 0. Any other code clears the stored result path instead of
        ' saving one.
        If errCode = 0 Then
            Global.App.ResultStore.SaveResultPath(outputLayerName)
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Uniform spaced station points complete"
        Else
            Global.App.ResultStore.ResultPath = ""
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Unable to get the uniform spaced station points. See the Log file for details"
        End If


        ' The shared result dialog is placed over this wizard and given the same owner before
        ' being shown modally.
        Global.App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        Global.App.AppContext.MainForms.ResultDialog.Left = Me.Left
        Global.App.AppContext.MainForms.ResultDialog.Top = Me.Top
        Global.App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result = Global.App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' The wizard closes and disposes only after the result dialog returns, whatever the
        ' outcome.
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        ' Typing in the combo also changes its text, so validation runs on every keystroke.
        CheckInput()
    End Sub

    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        CheckInput()
    End Sub

    Private Sub CheckInput()

        Dim selectedLayer As String = cmbLay.Text
        ' The checks run in order: input not blank, input path valid, output not blank. The first
        ' failure sets the message and disables Finish.
        If Trim(selectedLayer).Length = 0 Then
            labMessage.Text = "Please select an input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim resultLayer As String = txtResult.Text

        Dim outputLayerExist = Global.App.PathValidator.IsValidPath(selectedLayer, Global.App.StringTable.Lookup(1586))
        If outputLayerExist = False Then
            labMessage.Text = "Please select a valid layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(resultLayer).Length = 0 Then
            labMessage.Text = "Please select an output layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' The units label is refreshed from the input layer's spatial reference only once every
        ' check passes.
        lblUnits.Text = Global.App.LayerService.GetLayerSrefLinearUnits(selectedLayer)

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' LoadLayers returns a 1-based VB Collection, so the loop runs from 1 to Count. If it fails,
    ''' the error is shown in a message box and the combo keeps whatever items were added before the
    ''' failure.
    ''' </summary>
    Private Sub PopulateLayersCombo()
        Dim res As New Collection
        Try
            ' The empty collection created above is replaced by the LoadLayers result, which may
            ' be Nothing.
            res = Global.App.LayerService.LoadLayers(_geoTypes)
            If (res IsNot Nothing) Then
                Dim i As Integer
                If res.Count > 0 Then
                    For i = 1 To res.Count
                        Me.cmbLay.Items.Add(res.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub SumTable_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        ' FilterKeyChar decides whether the typed character is suppressed. Its result becomes
        ' e.Handled, which keeps the character out of the box.
        Dim keyPressHandled As Boolean = Global.App.NativeMethods.FilterKeyChar(tb, e.KeyChar, False)
        e.Handled = keyPressHandled
    End Sub


    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' Rerunning CheckInput refreshes the message and Finish state. The tolerance value itself
        ' is parsed only in cmdFinish_Click.
        CheckInput()
    End Sub
End Class
