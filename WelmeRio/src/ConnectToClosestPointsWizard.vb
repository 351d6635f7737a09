' Collects a point input layer, an output layer path and a positive tolerance, then runs the
' ConnectToClosestPoint operation of AlneRix.CYVOVOOutRun and reports the outcome in the shared
' result dialog. The constructor opens the help page, limits the layer list to point layers and
' fills the input combo through LayerService. The input comes from that combo or from browsing,
' and the output comes from a save dialog whose path goes through LayerService.BuildResultPath.
' Each change to the input, output or tolerance text reruns EnableFinish, so Finish is enabled
' only while every check passes. The last browse and save folders are kept in AppGlobals.Settings
' and reused the next time.
Option Explicit On
Option Strict On
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class ConnectToClosestPointsWizard
    ''' <summary>
    ''' Built once from the workspace directory when the form is created. The constructor reads it
    ''' to form the help URL.
    ''' </summary>
    Private alName As String = App.AppContext.Workspace.Info.DirectoryPath & "\help.htm"
    ''' <summary>
    ''' Given to LayerService.LoadLayers. Because it holds only Point, the combo is offered point
    ''' layers.
    ''' </summary>
    Private alLayType As List(Of GeoType)

    Public Sub New()

        InitializeComponent()


        ' Исользуем стандартный Internet Explorer для HTML help files (.htm/.chm).
        ' Здесь ищем наш файл помощи HTML в Assembly's.
        Dim targetURL As String = "file:///" & alName & "#Topic11549"
        helpBrowser.Navigate(targetURL)


        'GeoType list initialization 
        alLayType = New List(Of GeoType)
        alLayType.Add(GeoType.Point)
        labMessage.Text = ""

        ' Items are added without selecting any, so the combo text starts empty.
        LoadLayers()
    End Sub


    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim inLay As String

            Dim oFileDialog As New ValbeLix()

            ' Browsing starts in the folder remembered from the previous input browse.
            Dim tmpDirectoryName As String = AppGlobals.Settings.inputDialogPath
            oFileDialog.SetPath(tmpDirectoryName)
            oFileDialog.Filter = AddressOf Geo_Filter
            oFileDialog.ShowDialog()
            Dim oGeoItem As GeoFileItem = oFileDialog.GeoFileItem
            ' If the dialog returns no item, the combo and the remembered folder stay as they
            ' were.
            If oGeoItem Is Nothing Then Exit Sub
            inLay = oGeoItem.FullFeatureName
            ' A file geodatabase is itself stored as the next starting folder. Other files store
            ' their parent directory, e.g. C:\data\wells.shp stores C:\data.
            If oGeoItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = oGeoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(oGeoItem.FullFileName)
            End If
            Dim id As Integer
            ' The entry is appended even if the same text is already listed. Selecting it changes
            ' the combo text, which also reruns EnableFinish.
            id = cmbLay.Items.Add(inLay)
            Dim in1 As Integer = cmbLay.Items.Count - 1

            cmbLay.SelectedIndex = in1

            EnableFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Browse filter for the input: only items whose geometry type is Point are offered.
    ''' </summary>
    Private Function Geo_Filter(ByVal Item As FileItem) As Boolean
        Return Item.GeoItem.GeoType = GeoType.Point

    End Function

    ''' <summary>
    ''' Save filter for the output: only file geodatabase or shapefile items are offered.
    ''' </summary>
    Private Function File_Filter(ByVal Item As FileItem) As Boolean
        Dim res As Boolean
        res = Item.GeoItem.FileType = GeoFileType.FileGDB Or Item.GeoItem.FileType = GeoFileType.Shapefile
        Return res

    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' The output cannot be chosen until an input layer is set.
            If cmbLay.Text = String.Empty Then
                Dim mes1 As MsgBoxResult = MsgBox("Должен быть задан входной слой", MsgBoxStyle.OkOnly, "Выходной слой")
                Exit Sub
            End If
            Dim outLay As String
            Dim checkOut As Boolean
            Dim lastlayerexists As Boolean
            Dim oFileDialog As New ValbeLix()
            Dim tmpDirectoryName As String = AppGlobals.Settings.outputDialogPath
            oFileDialog.SetPath(tmpDirectoryName)
            oFileDialog.Filter = AddressOf File_Filter
            ' A cancelled save returns no item, and the output path becomes empty.
            Dim oGeoItem As GeoFileItem = oFileDialog.Save()

            If Not oGeoItem Is Nothing Then
                If oGeoItem.FileType = GeoFileType.FileGDB Then
                    ' For a geodatabase the layer name is joined to the container path with a
                    ' slash, e.g. C:\d\base.gdb/result. A shapefile uses its file name as it is.
                    outLay = oGeoItem.FullFileName & "/" & oGeoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = oGeoItem.FullFileName
                Else
                    outLay = oGeoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(oGeoItem.FullFileName)
                End If



                ' The existence check runs only for paths that pass the validator. A path that
                ' fails it is still passed on unchanged.
                checkOut = PathValidator.IsValidPath(outLay, "Layer")
                If checkOut = True Then
                    lastlayerexists = LayerService.IsLayerFileValid(outLay)
                    If lastlayerexists = False Then
                        Dim mes1 As MsgBoxResult = MsgBox("Не существует папки: " & outLay)
                        outLay = String.Empty
                    End If
                End If
            Else
                outLay = String.Empty
            End If


            Dim ExtOut As String
            ' The output box shows whatever BuildResultPath makes of outLay, even when it is
            ' empty. Setting the text triggers EnableFinish through TextChanged.
            ExtOut = LayerService.BuildResultPath(outLay)
            txtResult.Text = ExtOut
            EnableFinish()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output after an error makes EnableFinish disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim OPRun As New AlneRix.CYVOVOOutRun(True, "GE")
        Dim lay1 As String = cmbLay.Text
        Dim lay2 As String = txtResult.Text

        ' EnableFinish enables the button only for numeric text above zero, so this conversion
        ' sees text that has already been checked.
        Dim tol As Double = Convert.ToDouble(txtTolerance.Text)
        Dim duplicates = chkDuplicates.Checked

        Dim errmes As String = ""
        Dim schemecheck As Boolean
        ' On failure, errmes is shown in the result dialog and the wizard closes without running
        ' the operation.
        schemecheck = InputValidator.CheckLayerSelection(lay1, errmes, "")
        If schemecheck = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errmes
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Dispose()
            Exit Sub
        End If
        ' A return value of 0 counts as success, and any other value counts as failure.
        Dim intRes As Integer = OPRun.ConnectToClosestPoint(lay1, lay2, tol, duplicates)

        If intRes = 0 Then
            ' Only a successful run stores the output path. A failed run clears ResultPath.
            ResultStore.SaveResultPath(lay2)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Результат успешно создан"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Ошибка обработки"
        End If

        ' The dialog opens modally at the wizard's top-left corner, owned by the wizard's owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Typing in the combo revalidates the form, just as picking an item does.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        EnableFinish()
    End Sub


    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        EnableFinish()
    End Sub

    ''' <summary>
    ''' The checks run in order: input empty, input invalid, output empty, then tolerance. The first
    ''' one that fails sets its message and disables Finish. The units label is refreshed only after
    ''' both layers pass, so it follows the last accepted input. A tolerance of "0" and one of "abc"
    ''' give the same message.
    ''' </summary>
    Private Sub EnableFinish()
        Dim slay1 As String = cmbLay.Text
        If Trim(slay1).Length = 0 Then
            labMessage.Text = "Не задан входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim slay2 As String = txtResult.Text
        Dim bCheck As Boolean = PathValidator.IsValidPath(slay1, "Layer")
        If bCheck = False Then
            labMessage.Text = "Неверный входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(slay2).Length = 0 Then
            labMessage.Text = "Не задан выходной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(slay1)

        Dim docheck As Boolean = IsNumeric(Trim(txtTolerance.Text))
        Dim dvalue As Double
        If docheck = True Then
            dvalue = Convert.ToDouble(Trim(txtTolerance.Text))
            If dvalue <= 0 Then
                labMessage.Text = "Расстояние должно быть больше нуля"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "Расстояние должно быть больше нуля"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    'Layers for combobox temp collection
    Private Sub LoadLayers()
        ' The empty collection created here is replaced by the LoadLayers result.
        Dim SomeCol As New Collection
        Try
            SomeCol = LayerService.LoadLayers(alLayType)
            ' A missing or empty collection leaves the list empty. Load errors are shown in a
            ' message box, and the wizard still opens.
            If SomeCol Is Nothing Then
                Return
            End If
            Dim n As Integer = SomeCol.Count
            If n <= 0 Then
                'No layers
                Return
            End If
            Dim I As Integer
            Dim id As Integer
            ' A VB Collection is indexed from 1, so the loop runs from 1 to n inclusive.
            For I = 1 To n
                id = cmbLay.Items.Add(SomeCol(I))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtbox1 As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' When FilterKeyChar returns True, the key press is marked handled and the character does
        ' not reach the box.
        e.Handled = NativeMethods.FilterKeyChar(txtbox1, ch, False)
    End Sub


    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        EnableFinish()
    End Sub


End Class
