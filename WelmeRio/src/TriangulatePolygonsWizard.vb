' A wizard form that lets the user pick a polygon input layer and an output location, then runs
' polygon triangulation through AlneRix.CYVOVOOutRun and reports the outcome in the shared result
' dialog. On construction it fills the layer combo with polygon layers and opens a local help
' page. The input and output buttons use ValbeLix dialogs, which remember their last folder in
' application settings. validateParams runs again whenever the layer text or the result text
' changes, and it alone decides whether Finish is enabled.
Imports GeoCore
Imports GeoCore.Tools


Public Class TriangulatePolygonsWizard


    ''' <summary>
    ''' Field initializers run before the constructor body, so the help path is built from the
    ''' workspace directory when the form is created.
    ''' </summary>
    Dim strBookMark As String = App.AppContext.Workspace.Info.DirectoryPath & "/TriangulatePolygons.htm"
    ''' <summary>
    ''' Holds only GeoType.polygon. It is handed to LoadLayers so that only polygon layers are
    ''' listed.
    ''' </summary>
    Private lstGeoTypes As List(Of GeoType)

    Public Sub New()
        InitializeComponent()
        ' The help page is opened as a local file URL.
        Me.helpBrowser.Navigate("file://" & strBookMark)
        lstGeoTypes = New List(Of GeoType)
        lstGeoTypes.Add(GeoType.polygon)
        labMessage.Text = ""
        loadLayers()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layName As String
            Dim etDialog = New ValbeLix
            Dim lastPath = App.AppGlobals.Settings.inputDialogPath
            etDialog.SetPath(lastPath)
            ' Only polygon items are offered by the open dialog.
            etDialog.Filter = AddressOf polygonFile
            Dim res = etDialog.ShowDialog()
            Dim selectedItem = etDialog.GeoFileItem
            If selectedItem Is Nothing Then Exit Sub
            layName = selectedItem.FullFeatureName
            ' For a shapefile the full file name is remembered, while other types remember only
            ' their containing directory.
            If selectedItem.FileType = GeoFileType.shapefile Then
                App.AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If
            ' New items are appended, so index Count - 1 selects the layer just picked. That
            ' changes the combo text, and validateParams is then called explicitly.
            Dim ind = cmbLay.Items.Add(layName)
            Dim count As Integer = cmbLay.Items.Count
            cmbLay.SelectedIndex = count - 1
            validateParams()
        Catch ex As Exception
            Dim res = MsgBox(ex.Message)
        End Try
    End Sub
    Private Function polygonFile(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.polygon
    End Function
    ''' <summary>
    ''' The save dialog's filter accepts only shapefile and MapInfo items.
    ''' </summary>
    Private Function Shapes(item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.shapefile) Or (item.GeoItem.FileType = GeoFileType.MapInfo)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' No output dialog is shown until an input layer is chosen.
            If (cmbLay.Text = String.Empty) Then
                MsgBox("Не задан входной слой", MsgBoxStyle.OkOnly, "Неверные параметры")
                Exit Sub
            End If
            Dim strCBl As String
            Dim validOutput, validInput As Boolean
            Dim saveDialog = New ValbeLix
            Dim lastPath = App.AppGlobals.Settings.outputDialogPath
            saveDialog.SetPath(lastPath)
            saveDialog.Filter = AddressOf Shapes
            Dim savedItem = saveDialog.Save()

            ' A cancelled save leaves strCBl empty, and that empty value still goes through
            ' BuildResultPath below.
            If Not savedItem Is Nothing Then
                If savedItem.FileType = GeoFileType.FileGDB Then
                    ' Geodatabase results carry the layer name after FileItem.FilePartSeparator.
                    strCBl = savedItem.FullFileName & FileItem.FilePartSeparator & savedItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = savedItem.FullFileName
                Else
                    strCBl = savedItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(savedItem.FullFileName)
                End If

                ' The driver check runs only for a path that passes the validator. An invalid path
                ' keeps its value and goes on to BuildResultPath.
                validInput = App.PathValidator.IsValidPath(strCBl, "")
                If validInput Then
                    validOutput = App.LayerService.IsLayerFileValid(strCBl)
                    If validOutput = False Then
                        MsgBox("Не найдено подходящий драйвер для файла " & strCBl)
                        strCBl = String.Empty
                    End If
                End If
            Else
                strCBl = String.Empty
            End If
            Dim newFullName = App.LayerService.BuildResultPath(strCBl)
            txtResult.Text = newFullName
            validateParams()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' The tool is created with the flag True and its name, then called with the current combo
        ' text and result text.
        Dim outRun As New AlneRix.CYVOVOOutRun(True, "TriangulatePolygons")
        Dim inputLayer As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        Dim res As Integer = outRun.TriangulatePolygons(inputLayer, outputLayer)
        ' A return code of 0 means success. Any other value clears the stored result path and
        ' points the user to error.txt.
        If res = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Построение сетки триангуляции завершено!"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Построение сетки триангуляции завершилось неуспешно." & vbCrLf &
                "Рекомендации по исправлению ошибки в папке с файлами обработки в файле error.txt"
        End If

        'окно вывода результата
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' The shared result dialog opens at the wizard's top-left corner and is owned by the
        ' wizard's owner, not by the wizard itself.
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        ' The wizard closes and is disposed only after the modal result dialog returns.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        validateParams()

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        validateParams()
    End Sub

    Private Sub validateParams()
        Dim layname = cmbLay.Text

        ' Trim makes a whitespace-only name count as missing.
        If Trim(layname).Length = 0 Then
            labMessage.Text = "Не определен входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Only the input layer is validated here. An empty result text does not disable Finish.
        If Not App.PathValidator.IsValidPath(layname, "") Then
            labMessage.Text = "Неправильные атрибуты входного слоя"
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub

    'Заполнить ComboboxLay всеми слоями данных, подходящих под геометрию лежащую в пределах данного wizard-а
    Private Sub loadLayers()

        Dim resultLayerNames As New Collection
        Try
            ' LoadLayers returns a Visual Basic Collection, which is 1-based, so the loop below
            ' runs from 1 to Count. A Nothing result leaves the combo empty.
            resultLayerNames = App.LayerService.LoadLayers(lstGeoTypes)
            If resultLayerNames Is Nothing Then
                Exit Sub
            End If
            Dim count As Integer = resultLayerNames.Count
            If count > 0 Then
                For i As Integer = 1 To count
                    Dim indx1 = cmbLay.Items.Add(resultLayerNames.Item(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
