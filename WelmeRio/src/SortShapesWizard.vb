' Implements a wizard form that sorts the features of an input layer by an ordered list of fields
' and writes the result to an output layer. The input layer comes from a preloaded list or a file
' dialog, and choosing it fills the field combo. Each field picked is added as a grid row with an
' order of Ascending or Descending, and rows can be removed or moved up and down.
' SetCmdFinishEnabled re-checks the input and output after most edits. On Finish, the grid rows
' are packed into one string in grid order and passed to outRun.SortShapes with both layer paths.
Imports App
Imports AlneRix

Public Class SortShapesWizard

    Dim HelpHtmlFile As String ' Файл помощи
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to choose which layers fill the input list;
    ''' the constructor sets these to point, polyline, polygon and text.
    ''' </summary>
    Private iGeoTypes As List(Of GeoCore.GeoType) ' Доступные типы выходных пространственных объектов
    Private bCheckTimerEnabled As Boolean

    ' Выбранный элемент в DataGridView
    Private currentCol As Integer
    ''' <summary>
    ''' Together with currentCol, remembers the grid cell last clicked in PFlexGridCellClick so that
    ''' LstOptionsClick and LstFieldsClick know which cell to overwrite. The cell click must come
    ''' first, or the pick goes to whatever cell was stored before.
    ''' </summary>
    Private currentRow As Integer

    ' Конструктор
    Public Sub New()
        ' Defines help files
        HelpHtmlFile = App.AppContext.Workspace.Info.DirectoryPath & "\Help\Program\Wizards\SortShapes\Help.html"
        bCheckTimerEnabled = False
        ' Формирование обязательной инициализации компонента
        InitializeComponent()
        ' Отображает help-файл на вкладке Help
        Dim filePath As String = "file:///" & HelpHtmlFile & StringTable.Lookup(53703)
        ' Must follow InitializeComponent, because helpBrowser and labMessage do not exist until
        ' it has run.
        helpBrowser.Navigate(filePath)
        ' Инициализация доступных типов выходных пространственных объектов
        iGeoTypes = New List(Of GeoCore.GeoType)
        iGeoTypes.Add(GeoCore.GeoType.Point)
        iGeoTypes.Add(GeoCore.GeoType.Polyline)
        iGeoTypes.Add(GeoCore.GeoType.Polygon)
        iGeoTypes.Add(GeoCore.GeoType.Text)
        labMessage.Text = ""
        ' Runs after iGeoTypes is built, because fillInputLayers passes that list to
        ' LayerService.LoadLayers.
        fillInputLayers()
    End Sub

#Region "CONTROL FORM ELEMENTS"

#Region "HANDLERS"

    ''' <summary>
    ''' Opens the input file dialog and adds the chosen layer's full feature name to cmbLay. A
    ''' cancelled dialog leaves a null GeoFileItem and the handler exits without changes. Errors are
    ''' shown in a message box.
    ''' </summary>
    Private Sub CmdInputLayerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click

        Try
            Dim fileName As GeoCore.GeoFileItem
            Dim sName As String
            Dim etDialog As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = AppGlobals.Settings.inputDialogPath

            ' Отображает диалоговое окно открытия файла
            etDialog.SetPath(dialogPath)
            ' Only items whose geometry is point, polyline, text or polygon pass this filter.
            etDialog.Filter = AddressOf filterPolygon
            etDialog.ShowDialog()
            fileName = etDialog.GeoFileItem
            If fileName Is Nothing Then
                Exit Sub
            End If

            ' Полное имя слоя
            sName = fileName.FullFeatureName
            ' Если выбран слой или шейп-файл
            If fileName.FileType = GeoCore.GeoFileType.Shapefile Then
                ' For a shapefile the stored dialog start path is the full file name itself; for
                ' other types it is the containing directory.
                AppGlobals.Settings.inputDialogPath = fileName.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fileName.FullFileName)
            End If
            ' Добавляет слой в список и делает его активным
            cmbLay.Items.Add(sName)

            ' Selecting the just-added last item changes cmbLay's text, which fires
            ' cmbLayTextChanged to reload the field list and refresh the Finish button.
            Dim count As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = count

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Dialog filter that accepts an item only if its geometry type is point, polyline, text or
    ''' polygon.
    ''' </summary>
    Private Function filterPolygon(ByVal Args As GeoCore.Tools.FileItem) As Boolean
        Return Args.GeoItem.GeoType = GeoCore.GeoType.Point Or Args.GeoItem.GeoType = GeoCore.GeoType.Polyline Or Args.GeoItem.GeoType = GeoCore.GeoType.Text Or Args.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    ''' <summary>
    ''' Save-dialog filter that accepts only shapefile or file geodatabase items.
    ''' </summary>
    Private Function filterRaster(ByVal Args As GeoCore.Tools.FileItem) As Boolean
        Return Args.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or Args.GeoItem.FileType = GeoCore.GeoFileType.FileGDB
    End Function

    ' Определяет выходной шейп-файл
    Private Sub cmdResultClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click

        Try
            ' An input layer is required before an output can be picked; otherwise a message is
            ' shown and nothing changes.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim fileName As GeoCore.GeoFileItem
            Dim sName As String
            Dim bExists As Boolean
            Dim etDialog As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = AppGlobals.Settings.outputDialogPath


            ' Отображает диалоговое окно сохранения файла
            etDialog.SetPath(dialogPath)
            etDialog.Filter = AddressOf filterRaster
            ' Save returns Nothing when no target is chosen, which leads to an empty name below.
            fileName = etDialog.Save()
            ' Если файл выбран
            If Not fileName Is Nothing Then
                ' For a geodatabase the stored dialog path is the geodatabase path itself; for a
                ' shapefile it is the folder that holds the file.
                If fileName.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase item the layer name is joined to its path.
                    sName = fileName.FullFileName & "\" & fileName.LayerName
                    AppGlobals.Settings.outputDialogPath = fileName.FullFileName
                Else
                    sName = fileName.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileName.FullFileName)
                End If
                ' Проверяет корректность пути sName
                bExists = PathValidator.IsValidPath(sName, StringTable.Lookup(1586))
                ' The layer check runs only on a valid path. A layer that fails it is reported and
                ' blanked, so txtResult receives whatever BuildResultPath makes of an empty name.
                If bExists = True Then
                    ' Проверяет допустимость выходного слоя
                    Dim bRight As Boolean = LayerService.IsLayerFileValid(sName)

                    If bRight = False Then
                        MsgBox(StringTable.Lookup(45431) & sName, MsgBoxStyle.OkOnly)
                        sName = String.Empty
                    End If
                End If
            Else
                sName = String.Empty
            End If

            ' Setting txtResult.Text also fires txtResultTextChanged, so the button state is
            ' computed twice here.
            Dim layName As String = LayerService.BuildResultPath(sName) ' Формирует имя выходного слоя

            txtResult.Text = layName
            SetCmdFinishEnabled() ' Установка состояния кнопки запуска
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try

    End Sub

    ' Обработка клика по кнопке cmdFinish
    Private Sub cmdFinishClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click

        'Инициалищация объекта класса операций работы с полигонами

        Dim outRun As New CYVOVOOutRun(True, "Obj Generalization")

        Dim slay As String = Me.cmbLay.Text
        Dim soutlay As String = Me.txtResult.Text
        Dim sShapeField As String = "" 'Аргумент оставл в интерфейсе

        Dim i As Integer
        Dim sField As String
        Dim sPFeld As String
        'собираем словарь и параметры сортировки

        Dim performAggregate As New Dictionary(Of String, String)
        ' Sort spec sent to SortShapes as alternating field and order values, each followed by
        ' ";". For example, rows NAME/Ascending and AREA/Descending give
        ' "NAME;Ascending;AREA;Descending;".
        Dim psort As String = String.Empty
        Dim lCount As Integer = Me.pFlexGrid.RowCount - 1
        ' Rows are read in grid order, so the up and down buttons set the sort priority.
        For i = 0 To lCount
            sField = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString
            sPFeld = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString
            ' A row with an empty order value is left out of the spec.
            If Len(sPFeld) = 0 Then
            Else
                ' If a field appears on more than one row, only its first row counts; the
                ' dictionary exists only to detect these repeats.
                If performAggregate.ContainsKey(sField) Then
                Else
                    performAggregate.Add(sField, sPFeld)
                    psort = psort & sField & Chr(59) & sPFeld & Chr(59)
                End If
            End If
        Next

        Dim res As Integer
        ' A return of 0 means success; any other value takes the error branch below.
        res = outRun.SortShapes(slay, soutlay, psort)

        ' Only on success is the output path handed to ResultStore; on failure its stored path is
        ' cleared.
        If res = 0 Then
            ResultStore.SaveResultPath(soutlay)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "The operation successfully completed"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Errors when performing an operation"
        End If

        ' Places the shared result dialog at the wizard's top-left corner and shows it modally
        ' under the wizard's owner, before the wizard closes and disposes itself.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    ' Обрабатывает щелчок по кнопке Close
    Private Sub cmdCloseClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ' Обработка изменения выбранного слоя в выпадающем списке cmbLayClick
    Private Sub cmbLayClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ' Обрабатывает изменение текста в списке слоев
    Private Sub cmbLayTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged

        ' Заполнение выпадающего списка полей
        fillDisFields()
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()
    End Sub

    ' Обрабатывает изменение текста в результирующем поле
    Private Sub txtResultTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()
    End Sub

    ' Обрабатывает щелчок по ячейке в Flex Grid
    Private Sub PFlexGridCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            ' Header clicks have row index -1 and are ignored.
            If e.RowIndex = -1 Then
                Exit Sub
            End If

            currentCol = e.ColumnIndex
            currentRow = e.RowIndex

            ' Any exception in this handler, such as a cell with no value, is caught and ignored,
            ' so the click simply does nothing.
            Dim cValue As String = pFlexGrid.Item(currentCol, currentRow).Value.ToString

            ' Скрытие неактивных компонентов списка
            lstOptions.Visible = False
            lstFields.Visible = False


            If currentRow > -1 Then
                lstOptions.Visible = False
                ' Элемент сортировки полей
                If currentCol = 1 Then
                    ' Only the order column (index 1) gets the popup list, which is laid over the
                    ' clicked cell at its width.
                    Dim rRectangle As Rectangle = pFlexGrid.GetCellDisplayRectangle(currentCol, currentRow, True)
                    Dim sFeld As String = pFlexGrid.Item(0, currentRow).Value.ToString
                    Dim sLayer As String = Me.cmbLay.Text
                    Dim sF As String = sFeld

                    Dim j As Integer = 0
                    Dim k As Integer = 0
                    Dim sMode As String = FieldService.GetFieldTypeName(sLayer, sF, j, k)
                    ' The cell rectangle is relative to the grid, so the grid's own offset is
                    ' added to place the list on the form.
                    Dim iLeft As Integer = pFlexGrid.Left + rRectangle.Left
                    Dim iTop As Integer = pFlexGrid.Top + rRectangle.Top
                    Dim iWidth As Integer = pFlexGrid.Item(currentCol, currentRow).Size.Width

                    Dim lData As String() = {"Ascending", "Descending"}
                    Dim Data As String() = {"string", "float", "integer"}
                    lstOptions.DataSource = lData
                    Dim lCount As Integer
                    ' Height is 15 pixels per item up to five items and 80 pixels above that, then
                    ' scaled by ProductConstants.DefaultScale. For example, two items give 30
                    ' before scaling.
                    If lstOptions.Items.Count > 5 Then
                        lCount = 80
                    Else
                        lCount = lstOptions.Items.Count * 15
                    End If

                    lstOptions.Location = New Point(iLeft, iTop)
                    lstOptions.Width = iWidth
                    lstOptions.Height = CInt(lCount * ProductConstants.DefaultScale)
                    ' Preselects the cell's current value, so the list opens on Ascending or
                    ' Descending as already set.
                    lstOptions.SelectedItem = cValue
                    lstOptions.Visible = True
                End If
            End If

        Catch
        End Try

    End Sub

    ' Процедура обработки щелчка в списке опций
    Private Sub LstOptionsClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstOptions.Click

        ' Заменяем значение в таблице размерности
        pFlexGrid.Item(currentCol, currentRow).Value = lstOptions.Text
        ' The list stays hidden until the next click on an order cell.
        lstOptions.Visible = False
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()
    End Sub

    ' Процедура обработки щелчка в списке полей
    Private Sub LstFieldsClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.Click

        ' Writes the chosen field name into the cell stored by the last grid click.
        pFlexGrid.Item(currentCol, currentRow).Value = lstFields.Text
        lstFields.Visible = False
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()

    End Sub

    ' Установка состояния кнопки запуска и текста сообщения
    Private Sub SetCmdFinishEnabled()
        Dim inLayer As String = cmbLay.Text
        ' Checks run in order: the input is present, the input path is valid, then the output is
        ' present. The message shows the first failure, and Finish is enabled only when all three
        ' pass.
        If Trim(inLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
        Else
            Dim outLayer As String
            If Not PathValidator.IsValidPath(inLayer, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(45737)
                cmdFinish.Enabled = False
            Else
                outLayer = txtResult.Text
                If Trim(outLayer).Length = 0 Then
                    labMessage.Text = StringTable.Lookup(45796)
                    cmdFinish.Enabled = False
                Else
                    labMessage.Text = ""
                    cmdFinish.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub ControlClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub ControlChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetCmdFinishEnabled()
    End Sub

    ' Обрабатывает изменение индекса выделенного элемента в flexgrid
    Private Sub PFlexGridSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pFlexGrid.SelectionChanged

        ' Delete, up and down are enabled only while a row is selected. With an empty grid only
        ' delete is disabled; up and down keep their earlier state.
        If pFlexGrid.RowCount > 0 Then

            If pFlexGrid.SelectedRows.Count > 0 Then
                cmd1.Enabled = True
                cmd3.Enabled = True
                cmd4.Enabled = True
            Else
                cmd1.Enabled = False
                cmd3.Enabled = False
                cmd4.Enabled = False

            End If
        Else
            cmd1.Enabled = False
        End If
    End Sub

    ' Удаление строки таблицы размерности
    Private Sub Cmd1Click(sender As System.Object, e As System.EventArgs) Handles cmd1.Click

        ' Removes the first selected row. This handler is reached only when
        ' PFlexGridSelectionChanged has enabled the button.
        pFlexGrid.Rows.Remove(pFlexGrid.SelectedRows(0))
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()

    End Sub

    ''' <summary>
    ''' Обработка clickа по кнопке процедуры смещения на один вверх выделенного в гриде поля
    ''' </summary>
    Private Sub Cmd3Click(sender As System.Object, e As System.EventArgs) Handles cmd3.Click
        If pFlexGrid.SelectedRows.Count > 0 Then
            Dim index As Integer = pFlexGrid.SelectedRows(0).Index
            Dim row As DataGridViewRow = pFlexGrid.SelectedRows(0)

            ' The top row cannot move up.
            If index = 0 Then
                Exit Sub
            End If

            ' The same row object is taken out and reinserted one position higher, so its cell
            ' values move with it.
            pFlexGrid.Rows.Remove(row)
            pFlexGrid.Rows.Insert(index - 1, row)

            ' Moving the current cell keeps the moved row selected, so repeated clicks keep moving
            ' the same field.
            pFlexGrid.CurrentCell = pFlexGrid.Rows(index - 1).Cells(0)

        End If

    End Sub

    ''' <summary>
    ''' Обработка clickа по кнопке процедуры смещения на один вниз выделенного в гриде поля
    ''' </summary>
    Private Sub Cmd4Click(sender As System.Object, e As System.EventArgs) Handles cmd4.Click
        If pFlexGrid.SelectedRows.Count > 0 Then
            Dim index As Integer = pFlexGrid.SelectedRows(0).Index
            Dim row As DataGridViewRow = pFlexGrid.SelectedRows(0)

            ' The bottom row cannot move down.
            If index = Me.pFlexGrid.RowCount - 1 Then
                Exit Sub
            End If

            pFlexGrid.Rows.Remove(row)
            pFlexGrid.Rows.Insert(index + 1, row)

            ' Keeps the moved row selected after it goes down one position.
            pFlexGrid.CurrentCell = pFlexGrid.Rows(index + 1).Cells(0)

        End If

    End Sub

#End Region

#Region "PROCEDURES"

    Private Sub fillInputLayers()
        ' Заполнение по умолчанию списка слоев из оглавления
        Dim availableFeatures As New Collection

        Try
            ' A null or empty result leaves cmbLay with no preloaded layers.
            availableFeatures = LayerService.LoadLayers(iGeoTypes)

            If availableFeatures Is Nothing Then
                Exit Sub
            End If

            If availableFeatures.Count <= 0 Then
                Exit Sub
            End If

            Dim count As Integer = availableFeatures.Count

            ' The VB Collection is 1-based, so the loop runs from 1 to Count.
            For i As Integer = 1 To count
                cmbLay.Items.Add(availableFeatures(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' Процедура заполнения выпадающего списка Disolve fields
    Sub fillDisFields()

        ' With no input layer the field list keeps its previous items.
        Dim layName As String = cmbLay.Text
        If layName.Length = 0 Then
            Exit Sub
        End If
        ' The list is cleared only after a non-null field list comes back, so a failed lookup
        ' leaves the old fields in place.
        Dim fieldList As List(Of String) = FieldService.GetFieldNamesList(layName, StringTable.Lookup(8196), False)
        If fieldList Is Nothing Then
            Exit Sub
        End If
        cmbDisFields.Items.Clear()
        For Each myField As String In fieldList
            cmbDisFields.Items.Add(myField)
        Next

    End Sub

    Private Sub pdisTextKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim numberTextBox As TextBox
        Dim key As Char
        numberTextBox = CType(sender, TextBox)
        key = e.KeyChar
        ' e.Handled gets the result of NativeMethods.FilterKeyChar, so a True result stops the key
        ' from reaching the text box.
        e.Handled = NativeMethods.FilterKeyChar(numberTextBox, key, False)
    End Sub

    Private Sub pdisTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Установка состояния кнопки запуска
        SetCmdFinishEnabled()
    End Sub

    Private Sub cmbFld1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged

        Dim numRows As Integer
        ' Clearing the combo text at the end of this handler resets the selection to -1 and raises
        ' this event again; this check stops that second call from adding a row.
        If cmbDisFields.SelectedIndex = -1 Then
            Exit Sub
        End If

        With pFlexGrid
            numRows = .RowCount
            ' Growing RowCount by one adds an empty row at index numRows. The row is filled with
            ' the trimmed field name and the default order Ascending.
            .RowCount = .RowCount + 1
            .Rows(numRows).Cells(0).Value = Trim(cmbDisFields.Text)
            .Rows(numRows).Cells(1).Value = "Ascending"
        End With
        ' Clearing the text lets the same field be chosen again, which adds another row;
        ' cmdFinishClick later keeps only the first of such repeats.
        cmbDisFields.Text = ""

    End Sub

#Region "Messages"

#End Region

#End Region

#End Region

End Class
