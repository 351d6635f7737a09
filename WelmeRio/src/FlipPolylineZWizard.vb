' Collects an input polyline layer and an output table, then passes both names and a direction
' flag to CYVOVOOutRun.FlipPolylinesZ. The constructor loads the help page and fills the layer
' combo with polyline layers from LayerService. The two browse buttons set the input and output
' and store the last-used dialog folders in AppGlobals.Settings. Every change to the combo text or
' the output text runs VerifyParameters, which decides whether cmdFinish is enabled. Finish and
' the early-failure path both show the shared ResultDialog over this form, then close and dispose
' the form.
Option Strict Off
Option Explicit On
Imports AlneRix
Imports GeoCore.Tools
Imports App

Public Class FlipPolylineZWizard
    Dim helpFilename As String = AppContext.Workspace.Info.DirectoryPath & StringLoader.GetString("werEditHelp10")
    ''' <summary>
    ''' Limits LayerService.LoadLayers to polyline layers only.
    ''' </summary>
    Dim iGeoTypes As List(Of GeoCore.GeoType)
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim _helpFilename As String = StringLoader.GetString("fileUrl") & helpFilename & StringLoader.GetString("werEditHelp10b")
        helpBrowser.Navigate(_helpFilename)
        iGeoTypes = New List(Of GeoCore.GeoType)
        iGeoTypes.Add(GeoCore.GeoType.Polyline)
        labMessage.Text = ""
        FillComboBoxFromMapinfo()

    End Sub
    ''' <summary>
    ''' An empty or null layer collection, or an exception, leaves the combo box as filled so far;
    ''' an exception is also shown in a message box.
    ''' </summary>
    Private Sub FillComboBoxFromMapinfo()
        Dim col As New Collection
        Try
            col = LayerService.LoadLayers(iGeoTypes)
            If col Is Nothing Then
            ElseIf col.Count > 0 Then
                ' The VB Collection is 1-based, so the loop runs from 1 to Count.
                For i As Integer = 1 To col.Count
                    Me.cmbLay.Items.Add(col(i))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdInputLayer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInputLayer.Click
        Try

            Dim tableName As String
            ' Select layer
            Dim lay As GeoCore.GeoFileItem
            Dim f As New GeoCore.Tools.ValbeLix
            Dim path As String = AppGlobals.Settings.inputDialogPath
            f.SetPath(path)
            ' The dialog receives IsMapinfoPolyline as its filter, which accepts an item only when
            ' its GeoType is Polyline.
            f.Filter = AddressOf IsMapinfoPolyline
            f.ShowDialog()
            lay = f.GeoFileItem
            If lay Is Nothing Then Return
            tableName = lay.FullFeatureName
            ' For MapInfo items the full file name is stored as the next start path, and for other
            ' file types its directory is stored, so the next input dialog opens there.
            If lay.FileType = GeoCore.GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = lay.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(lay.FullFileName)
            End If

            cmbLay.Items.Add(tableName)
            Dim indx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = indx
            VerifyParameters()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function IsMapinfoPolyline(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function
    Private Function IsMapinfoTable(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Accepts MapInfo tables and shapefiles as output targets.
        Return item.GeoItem.FileType = GeoCore.GeoFileType.MapInfo Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function
    ' Save output TAB file
    Private Sub cmdResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResult.Click
        Dim fullTableName As String
        Try
            ' An output can be chosen only after an input layer is set. Otherwise the user gets an
            ' info message and nothing changes.
            If Me.cmbLay.Text = String.Empty Then
                Dim t = MsgBox(StringLoader.GetString("msgWizardParam"), , StringLoader.GetString("TitleInfo"))
                Return
            End If
            Dim f As New GeoCore.Tools.ValbeLix
            Dim path As String = AppGlobals.Settings.outputDialogPath
            f.SetPath(path)
            f.Filter = AddressOf IsMapinfoTable
            Dim lay As GeoCore.GeoFileItem = f.Save
            If lay IsNot Nothing Then
                ' MapInfo outputs are named by feature name, and other types by full file name.
                ' The remembered output path follows the same split as the input dialog.
                If lay.FileType = GeoCore.GeoFileType.MapInfo Then
                    fullTableName = lay.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = lay.FullFileName
                Else
                    fullTableName = lay.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(lay.FullFileName)
                End If
                ' The file check runs only for a path PathValidator accepts. A failed check blanks
                ' the name, so BuildResultPath receives an empty string.
                If PathValidator.IsValidPath(fullTableName, "") Then
                    Dim rez As Boolean = LayerService.IsLayerFileValid(fullTableName)
                    If Not rez Then
                        Dim t = MsgBox(StringLoader.GetString("msgSaveFileError") & fullTableName)
                        fullTableName = String.Empty
                    End If
                End If
            Else
                fullTableName = String.Empty
            End If
            Dim t2 As String = LayerService.BuildResultPath(fullTableName)
            Me.txtResult.Text = t2
            VerifyParameters()

        Catch ex As Exception
            Dim t = MsgBox(ex.Message)
            ' Clearing the output fires TextChanged, and VerifyParameters then disables Finish,
            ' because every path through it with a blank output leaves the button off.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As New AlneRix.CYVOVOOutRun(True, "eMapinfoTable.chm")
        Dim tableName As String = cmbLay.Text
        Dim outTable As String = Me.txtResult.Text
        Dim msg As String = ""
        Dim yesm = InputValidator.CheckLayerSelection(tableName, msg, "")
        ' If the selection check fails, msg is shown in the result dialog at this form's position
        ' and the form closes without running the operation.
        If Not yesm Then AppContext.MainForms.ResultDialog.labRes.Text = msg : AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual : AppContext.MainForms.ResultDialog.Left = Me.Left : AppContext.MainForms.ResultDialog.Top = Me.Top : AppContext.MainForms.ResultDialog.Owner = Me.Owner : AppContext.MainForms.ResultDialog.ShowDialog() : Me.Close() : Me.Dispose() : Return
        Dim down As Boolean
        ' A checked opDown passes True, and any other state passes False.
        If Me.opDown.Checked Then down = True Else down = False
        Dim rez As Integer = outRun.FlipPolylinesZ(tableName, outTable, down)
        ' A return of 0 counts as success and records outTable in ResultStore. Any other value
        ' clears ResultPath.
        If rez = 0 Then
            ResultStore.SaveResultPath(outTable)
            AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("msgCompletedSuccessfully")
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringLoader.GetString("msgOperNotCompleted")
        End If
        ' The dialog opens at this form's top-left corner and shares its owner. ShowDialog is
        ' modal, so Close and Dispose run only after the user dismisses it.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual : AppContext.MainForms.ResultDialog.Left = Me.Left : AppContext.MainForms.ResultDialog.Top = Me.Top : AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()


    End Sub
    Private Sub cmbLay_SelectedIndexChanged1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Runs on typed edits as well as selection changes, so the Finish state follows every
    ''' keystroke.
    ''' </summary>
    Private Sub cmbLay_TextChanged1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.TextChanged
        VerifyParameters()

    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        VerifyParameters()

    End Sub

    ''' <summary>
    ''' The checks run in order: non-blank input, valid input path, MapInfo layer, non-blank output.
    ''' The first failure sets labMessage, disables Finish and returns, so only one message shows at
    ''' a time. For example, with both fields blank only werGetShereLinesError0 appears.
    ''' </summary>
    Private Sub VerifyParameters()
        Dim tableName As String
        ' Tab 1
        tableName = cmbLay.Text
        If Trim(tableName).Length = 0 Then
            labMessage.Text = StringLoader.GetString("werGetShereLinesError0")
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(tableName, "") Then
            labMessage.Text = StringLoader.GetString("wexViewError1")
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not LayerService.IsMapInfoLayer(tableName) Then
            labMessage.Text = StringLoader.GetString("wexCurImage0_0") & StringLoader.GetString("eMW40")
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The output is checked only for being non-blank. Its validity is tested in
        ' cmdResult_Click when it is chosen.
        Dim outTable As String = txtResult.Text
        If Trim(outTable).Length = 0 Then
            labMessage.Text = StringLoader.GetString("msgSaveFileError")
            cmdFinish.Enabled = False
            Exit Sub
        Else
            labMessage.Text = ""
        End If
        cmdFinish.Enabled = True
    End Sub
End Class
