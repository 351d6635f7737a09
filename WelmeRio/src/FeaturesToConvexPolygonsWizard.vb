Imports GeoCore, GeoCore.Tools
Imports System.IO

''' <summary>
''' Форма, предназначенная для задания параметров команды преобразования объектов в выпуклые полигоны
''' </summary>
''' <remarks>Форма предназначена для интерактивного ввода исходных данных и запуска
''' команды FeaturesToConvexPolygons</remarks>
Public Class FeaturesToConvexPolygonsWizard
    ''' <summary>
    ''' The help path is built when the field is initialised, before the constructor body runs, so
    ''' the workspace must already be open when this form is created.
    ''' </summary>
    Private helpLink As String = App.AppContext.Workspace.Info.DirectoryPath + "\Help\function.htm"
    ''' <summary>Список допустимых типов объектов векторного слоя</summary>
    Private snTypes As List(Of GeoType)

    ''' <summary>Конструктор формы</summary>
    Public Sub New()
        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' The fragment after "#" makes the help page open at this command's section, not at the
        ' top of function.htm.
        Dim helpStr As String = "file://" & helpLink & "#" & "sec016_8_2"
        helpBrowser.Navigate(helpStr)

        ' Допустимые типы объекта слоя
        snTypes = New List(Of GeoType)
        ' These three types must match onFileDialogFilter, so the preloaded list and the browse
        ' dialog offer the same kinds of layers.
        snTypes.Add(GeoType.Polygon)
        snTypes.Add(GeoType.Multipoint)
        snTypes.Add(GeoType.Polyline)
        labMessage.Text = ""
        ' Проверка заполнения списка входных слоев и задание выбранного по умолчанию слоя

        SetCmbLays()
    End Sub

#Region "Вводные функции InputLayer: выбор входного векторного слоя"
    ''' <summary>Событие: Выбор входного слоя</summary>
    ''' <remarks>Выбранный слой добавляется в комбо-бокс входного слоя и становится текущим.</remarks>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As ValbeLix = New ValbeLix()
            Dim lastFile As String = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(lastFile)
            fileDialog.Filter = AddressOf onFileDialogFilter
            fileDialog.ShowDialog()
            Dim geofile As GeoFileItem = fileDialog.GeoFileItem
            ' Nothing is returned when the dialog is cancelled or no file was picked; the saved
            ' folder and the list then stay unchanged.
            If geofile Is Nothing Then Return 'Имя не задано - пустой список файлов
            Dim layername As String = geofile.FullFeatureName

            ' A directory item is remembered as it is; for a file, its parent folder is
            ' remembered, so the next dialog opens beside it.
            If geofile.FileType = GeoFileType.Folder Then
                App.AppGlobals.Settings.inputDialogPath = geofile.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geofile.FullFileName)
            End If

            ' Entries are not checked for duplicates, so picking the same layer twice adds it
            ' twice.
            cmbLay.Items.Add(layername)
            Dim ind As Integer = cmbLay.Items.Count - 1
            ' Setting SelectedIndex changes Text, which also raises TextChanged and
            ' RefreshComplete.
            cmbLay.SelectedIndex = ind
            ' Обновить сообщение
            RefreshComplete()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Функция фильтрации файлов в диалоге выбора</summary>
    ''' <param name="item">Тип или другие характеристики файла, по которым выполняется фильтрация файлов</param>
    ''' <returns>True - файл проходит фильтр</returns>
    ''' <remarks>Пропускает слои полигонов, точек и линий.</remarks>
    Private Function onFileDialogFilter(ByVal item As FileItem) As Boolean
        ' Uses Or, not OrElse, so GeoType is read for all three comparisons.
        Return item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Multipoint Or _
        item.GeoItem.GeoType = GeoType.Polyline
    End Function

    ''' <summary>Функция фильтрации файлов в диалоге выбора выходного слоя</summary>
    ''' <param name="item">Тип или другие характеристики файла, по которым выполняется фильтрация файлов</param>
    ''' <returns>True - файл проходит фильтр</returns>
    ''' <remarks>Пропускает папки и shape-файлы.</remarks>
    Private Function onOutputFileDialogFilter(ByVal item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Folder Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>Выбор файла выходных данных</summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be set before the output can be chosen.
            If cmbLay.Text = String.Empty Then
                MsgBox("Задайте исходный слой!", MsgBoxStyle.OkOnly, "Ошибка")
                Exit Sub
            End If
            Dim fileDialog As ValbeLix = New ValbeLix()
            Dim lastFile As String = App.AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(lastFile)
            fileDialog.Filter = AddressOf onOutputFileDialogFilter
            Dim buffer As GeoFileItem = fileDialog.Save()
            Dim fullLayerName As String
            If buffer IsNot Nothing Then
                If buffer.FileType = GeoFileType.Folder Then
                    ' For a directory, the layer name typed in the save dialog is joined to the
                    ' folder to form the result path.
                    fullLayerName = buffer.FullFileName + "\" + buffer.LayerName
                    App.AppGlobals.Settings.outputDialogPath = buffer.FullFileName
                Else
                    fullLayerName = buffer.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(buffer.FullFileName)
                End If
                ' Проверка выбранного слоя
                Dim fileName As String = fullLayerName
                Dim message As String = App.StringTable.Lookup(1586)
                ' If the path check fails, the layer-file check is skipped and the chosen name is
                ' kept.
                If App.PathValidator.IsValidPath(fileName, message) Then
                    Dim isValid As Boolean = App.LayerService.IsLayerFileValid(fullLayerName)
                    If Not isValid Then
                        MsgBox(App.StringTable.Lookup(45431) + fullLayerName, MsgBoxStyle.OkOnly)
                        ' An existing but unusable layer clears the result, so BuildResultPath
                        ' gets an empty name.
                        fullLayerName = String.Empty
                    End If
                End If
            Else
                ' A cancelled save dialog also clears the result, which disables Finish through
                ' RefreshComplete.
                fullLayerName = String.Empty
            End If
            Dim res As String = App.LayerService.BuildResultPath(fullLayerName)
            txtResult.Text = res
            ' Обновить сообщение
            RefreshComplete()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the text after a failure raises TextChanged, so Finish is disabled again.
            txtResult.Text = String.Empty
        End Try
    End Sub
#End Region

#Region "Функции перехода на форму вывода и завершение формы"
    ''' <summary>Событие: Выполнение команды</summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim cyvovo As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, "Фaйл ошибок")
        ' Исходные данные для команды.
        Dim SourceLayerName As String = cmbLay.Text
        Dim ResultLayerName As String = txtResult.Text
        ' Проверка входного слоя
        Dim mess As String = ""

        ' On a failed check the command is not run; the message goes to the shared result dialog
        ' and the wizard closes.
        If Not App.InputValidator.CheckLayerSelection(SourceLayerName, mess, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = mess
            ' The result dialog opens at the wizard's position and gets the wizard's owner, so it
            ' stays with the main window after the wizard closes.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' 0 means success; any other value is treated as an error.
        Dim res As Integer = cyvovo.FeaturesToConvexPolygons(SourceLayerName, ResultLayerName)
        If res = 0 Then
            ' The result path is stored only after a successful run.
            App.ResultStore.SaveResultPath(ResultLayerName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Команда выполнена"
        Else
            ' Команда выполнена с ошибкой 
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Команда выполнена с ошибкой"
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        ' ShowDialog blocks, so the wizard closes only after the result dialog is dismissed.
        Dim res1 As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
        Exit Sub
    End Sub

    ''' <summary>Событие: Выход из мастера </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
#End Region

#Region "Управление доступностью элементов, обновление параметров"
    ''' <summary>Событие: Пользователь выбирает объект из списка объектов</summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>Событие: Изменение параметров выбранного исходного объекта</summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' Обновить сообщение
        RefreshComplete()
    End Sub

    ''' <summary>Событие: Изменение текста в строке выходного слоя</summary>
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ' Обновить сообщение
        RefreshComplete()
    End Sub

    ''' <summary>Проверка полноты задания исходных данных и формирование сообщения</summary>
    Private Sub RefreshComplete()
        ' Кнопка «Готово» доступна, если задан допустимый входной слой и задан слой результата

        Dim sl As String = cmbLay.Text
        Dim ResultLayerName As String = txtResult.Text
        ' Trim makes a name made only of spaces count as empty. Checks run input first, so the
        ' message names the first missing item.
        If Trim(sl).Length = 0 Then
            labMessage.Text = "Задайте входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim name As String = sl
        Dim message As String = App.StringTable.Lookup(1586)
        ' The input must exist on disk; the output is only checked for being non-empty.
        If Not App.PathValidator.IsValidPath(name, message) Then
            labMessage.Text = "Входной слой не найден на диске"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(ResultLayerName).Length = 0 Then
            labMessage.Text = "Задайте слой результата"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
#End Region

    ''' <summary>Задание списка векторных входных слоев</summary>
    ''' <remarks>Заполнение списка входных слоев допустимых типов</remarks>
    Private Sub SetCmbLays()
        Dim layList As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Try
            ' If LoadLayers throws, the error is shown in a message box and the list keeps
            ' whatever was added before it.
            layList = App.LayerService.LoadLayers(snTypes)
            If layList IsNot Nothing Then
                If layList.Count > 0 Then
                    Dim count As Integer = layList.Count
                    ' VB Collection indexes start at 1, hence 1 To count.
                    For i As Integer = 1 To count
                        cmbLay.Items.Add(layList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Процедура приема клавиатурного ввода</summary>
    ''' <remarks>Разрешаемые символы: для имени директории - Ru, En, _, цифры, дефис
    ''' для имени слоя - Ru, En, _, цифры, дефис, точка</remarks>
    Private Sub txtResult_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' Handled = True rejects the key; FilterKeyChar decides which characters are allowed.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, ch, False)
    End Sub

    ''' <summary>Обновление сообщения при изменении текста выходного слоя</summary>
    Private Sub OnResultTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Обновить сообщение
        RefreshComplete()
    End Sub

End Class
