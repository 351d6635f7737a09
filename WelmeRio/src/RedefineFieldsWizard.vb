' Lets the user pick an input layer and an output location, then lists the input layer's fields in
' a grid where the name, type and two numeric sizes of each field can be edited before the fields
' are rewritten into the output. Choosing an input fills the combo box, whose TextChanged rebuilds
' the grid through fill_table and then validates the form through lay_fill. Grid edits and list
' clicks also end in lay_fill, which is the only place that enables cmdFinish. The cell handlers
' share the fields x, y and thisDefault, so a cell's coordinates and its value before editing are
' recorded on entry and used again when editing ends or a list item is clicked. cmdFinish packs
' every grid row into one delimited string and passes it to RedefineFields.
Imports System.IO

Public Class RedefineFieldsWizard
    ' inputDialogPath, outputDialogPath - глобальный переменные, которые хранятся в реестре
    Dim helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers when the combo box is first filled; the constructor
    ''' fills it before calling Fill_Tmp_Tables.
    ''' </summary>
    Private iList As List(Of GeoCore.GeoType)
    Private bIsInit As Boolean = False
    ''' <summary>
    ''' Column and row of the grid cell last entered or edited; source_Click and source_ClickLst
    ''' write the chosen list text into this cell.
    ''' </summary>
    Private x, y As Integer
    ''' <summary>
    ''' Cell value captured on entry, restored by PFlexGrid_CellEndEdit when a numeric column
    ''' receives non-numeric text.
    ''' </summary>
    Private thisDefault As String


    Public Sub New()
        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim h$ = App.StringTable.Lookup(26263) & helpPath & App.StringTable.Lookup(59524)
        ' The help page address is built from string table entries around helpPath, which is
        ' already set because field initializers run before the constructor body.
        helpBrowser.Navigate(h)
        '
        iList = New List(Of GeoCore.GeoType)

        ' Four types are listed, and the same four are accepted by IsVector when browsing for an
        ' input layer.
        iList.Add(GeoCore.GeoType.Point)
        iList.Add(GeoCore.GeoType.Polyline)
        iList.Add(GeoCore.GeoType.Polygon)
        iList.Add(GeoCore.GeoType.Raster)

        labMessage.Text = ""
        '
        Fill_Tmp_Tables()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            ' A fresh dialog is created on each click, starting in the folder remembered from the
            ' previous input choice.
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim dialogPath$ = App.AppGlobals.Settings.inputDialogPath
            dialog.SetPath(dialogPath)
            dialog.Filter = AddressOf IsVector

            Dim dialogResult = dialog.ShowDialog()
            Dim fullLayerName As String

            ' при жммащке "Отмена"
            If dialog.GeoFileItem Is Nothing Then Exit Sub

            ' When Cancel is pressed GeoFileItem stays Nothing and the method has already
            ' returned, so nothing below runs and the remembered folder is kept.
            fullLayerName = dialog.GeoFileItem.FullFeatureName
            ' Сохранение в реестре папки ввода

            If dialog.GeoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                ' A file geodatabase is itself a folder, so its own path is remembered; for other
                ' types the containing directory is remembered.
                App.AppGlobals.Settings.inputDialogPath = dialog.GeoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(dialog.GeoFileItem.FullFileName)
            End If

            cmbLay.Items.Add(fullLayerName)
            Dim index% = cmbLay.Items.Count - 1
            ' Selecting the newly appended item changes the combo text, which rebuilds the grid
            ' and revalidates the form through cmbLay_TextChanged.
            cmbLay.SelectedIndex = index
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Filter for the input dialog: an item passes only when its geometry type is one of the four
    ''' listed in the constructor.
    ''' </summary>
    Private Function IsVector(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or _
            item.GeoItem.GeoType = GeoCore.GeoType.Point Or _
            item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or _
        item.GeoItem.GeoType = GeoCore.GeoType.Raster
    End Function

    ''' <summary>
    ''' Filter for the output dialog: only file geodatabase and shapefile items pass.
    ''' </summary>
    Private Function IsSxfFile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
            item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' проверка наличия входных файлов
            If cmbLay.Text = String.Empty Then
                ' Stops before any dialog opens if no input layer has been chosen.
                Dim iop = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            '
            '
            ' Запрашиваем выходной слой
            ' Открывает окно выбора пути, где будет создан слой
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(dialogPath)

            dialog.Filter = AddressOf IsSxfFile
            ' Запись выходного файла

            Dim fileItem As GeoCore.GeoFileItem = dialog.Save()

            Dim fullOutputFileName As String
            Dim isPathValid As Boolean
            Dim isCorrectFile As Boolean


            If Not fileItem Is Nothing Then
                ' Задаем результирующее имя файла

                If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Inside a file geodatabase the output is addressed as the database path, a
                    ' separator from the string table and the layer name.
                    fullOutputFileName = fileItem.FullFileName & App.StringTable.Lookup(5310) & fileItem.LayerName

                    '
                    ' Сохранение в реестре папки вывода
                    App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName

                Else
                    fullOutputFileName = fileItem.FullFileName

                    ' Сохранение в реестре папки вывода
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
                End If

                ' проверка выходного пути
                isPathValid = App.PathValidator.IsValidPath(fullOutputFileName, App.StringTable.Lookup(1586))

                '
                If isPathValid Then
                    ' проверка корректности выходного слоя
                    isCorrectFile = App.LayerService.IsLayerFileValid(fullOutputFileName)

                    If Not isCorrectFile Then
                        Dim iop = MsgBox(App.StringTable.Lookup(45431) & fullOutputFileName, MsgBoxStyle.OkOnly, Nothing)

                        ' A rejected layer clears the name, so BuildResultPath receives an empty
                        ' string just as it does when the save dialog is cancelled.
                        fullOutputFileName = String.Empty
                    End If
                End If
            Else
                fullOutputFileName = String.Empty
            End If
            '
            Dim resultText$ = App.LayerService.BuildResultPath(fullOutputFileName)
            ' Setting the text already triggers txtRes_TextChanged and so lay_fill; the following
            ' explicit call repeats the check.
            txtResult.Text = resultText
            '
            lay_fill()

        Catch ex As Exception
            Dim iop = MsgBox(ex.Message)
            ' Any failure empties the result box, which keeps cmdFinish disabled on the next
            ' lay_fill.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdFinish.Click
        '
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        '

        Dim input$ = cmbLay.Text
        Dim output$ = txtResult.Text
        Dim checkMessage As String = ""
        ' When the input fails the check, the result dialog shows the returned message and this
        ' wizard closes without running the operation.
        If Not App.InputValidator.CheckLayerSelection(input, checkMessage, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = checkMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual

            ' The shared result dialog is placed over this form and given the same owner, so it
            ' appears where the wizard was.
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            Dim dr As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        '
        Dim dict As New Dictionary(Of String, String)
        Dim dictAttrT As New Dictionary(Of String, String)
        '


        Dim fields As String = String.Empty
        Dim oldName As String
        Dim newName As String
        Dim fieldType As String
        Dim precision As Integer

        Dim bPrecision As Integer
        Dim iTest As Integer
        '
        For i As Integer = 0 To pFlexGrid.RowCount - 1
            oldName = pFlexGrid.Item(0, i).Value.ToString
            If Not dict.ContainsKey(oldName) Then
                dict.Add(oldName, App.StringTable.Lookup(59363))
            End If
        Next
        '
        For i As Integer = 0 To pFlexGrid.RowCount - 1
            oldName = pFlexGrid.Item(0, i).Value.ToString
            newName = pFlexGrid.Item(1, i).Value.ToString
            fieldType = pFlexGrid.Item(2, i).Value.ToString
            ' CInt throws if a size cell holds non-numeric text; PFlexGrid_CellEndEdit puts the
            ' previous value back to prevent that.
            precision = CInt(pFlexGrid.Item(3, i).Value)
            bPrecision = CInt(pFlexGrid.Item(4, i).Value)
            '
            If Not dict.ContainsKey(newName) Then
                dict.Add(newName, App.StringTable.Lookup(59376))
            End If

            ' проверка значений
            Dim ts$ = fieldType.ToUpper
            ' Any type not among the four accepted names is replaced by the one from entry 59400;
            ' for example a typed value that matches none of the four is sent as that type.
            If Not (ts = App.StringTable.Lookup(59391) _
                 Or ts = App.StringTable.Lookup(59400) _
                 Or ts = App.StringTable.Lookup(59413) _
                 Or ts = App.StringTable.Lookup(59428) _
                ) Then
                ts = App.StringTable.Lookup(59400)
            End If
            '
            If Not ts = App.StringTable.Lookup(59391) Then bPrecision = 0
            ' Each row adds five values (old name, new name, type, first size, second size) joined
            ' by the separator from entry 7802 and ended by the terminator from entry 5274.
            fields = fields & oldName & App.StringTable.Lookup(7802) & newName & App.StringTable.Lookup(7802) & ts & _
            App.StringTable.Lookup(7802) & precision & App.StringTable.Lookup(7802) & bPrecision & App.StringTable.Lookup(5274)

        Next
        '
        iTest = outRun.RedefineFields(input, output, fields)
        ' A return of 0 counts as success and stores the output path; any other value clears the
        ' stored path.
        If iTest = 0 Then
            App.ResultStore.SaveResultPath(output)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""

            App.AppContext.MainForms.ResultDialog.labRes.Text = " Произошли ошибки при слиянии"
        End If
        '
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual

        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ' The result dialog is modal, so the wizard closes and is disposed only after the user
        ' dismisses it.
        Dim winDiagResult As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()

        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        ' The grid is rebuilt before validation because lay_fill checks and rewrites the rows of
        ' the current layer.
        fill_table()
        '
        lay_fill()

    End Sub

    Private Sub txtRes_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        lay_fill()
    End Sub

    Private Sub source_Click(sender As Object, e As EventArgs) Handles lstOptions.Click
        ' Writes the chosen type into the cell recorded by PFlexGrid_CellEnter and hides the list.
        pFlexGrid.Item(x, y).Value = lstOptions.Text
        lstOptions.Visible = False
        lay_fill()
    End Sub

    Private Sub source_ClickLst(sender As Object, e As EventArgs) Handles lstFields.Click
        ' The chosen text goes into the recorded cell first, so column 2 of row y already holds it
        ' when read below.
        pFlexGrid.Item(x, y).Value = lstFields.Text
        lstFields.Visible = False
        '
        ' запись в ту же строку
        Dim sText As String = pFlexGrid.Item(1, y).Value.ToString
        Dim fullText As String = pFlexGrid.Item(0, y).Value.ToString
        Dim newtText As String = pFlexGrid.Item(2, y).Value.ToString

        ' Every row whose original name equals the column 2 value of row y receives row y's new
        ' name in column 1 and its original name in column 2.
        For i As Integer = 0 To pFlexGrid.Rows.Count - 1
            Dim t = pFlexGrid.Item(0, i).Value.ToString

            If t = newtText Then
                pFlexGrid.Item(1, i).Value = sText
                pFlexGrid.Item(2, i).Value = fullText
            End If
        Next
        '
        lay_fill()
    End Sub

    Private Sub lay_fill()
        ' проверка наличия файлов
        Dim inputFile$ = cmbLay.Text
        ' Each early exit disables cmdFinish and hides the grid panel, so the operation can start
        ' only after input and output both pass.
        If Trim(inputFile).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            panDissolve.Visible = False

            Exit Sub
        End If
        '
        '
        ' проверка входного слоя
        If Not App.PathValidator.IsValidPath(inputFile, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            panDissolve.Visible = False

            Exit Sub
        End If
        '

        Dim outputFile As String = txtResult.Text

        If Trim(outputFile).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            panDissolve.Visible = False

            Exit Sub
        End If

        ' видимость таблицы атрибутов
        panDissolve.Visible = True
        labMessage.Text = ""
        '
        ' проверка корректности таблицы атрибутов 
        Dim nameField As String = String.Empty
        Dim fieldMappingText As String = String.Empty
        Dim fldT As String = String.Empty
        '
        ' если есть входные слои,
        ' то получаем список полей
        Dim fieldMapping As String = App.LayerService.GetFields(outputFile)

        Try
            Dim newNameList As New List(Of String)
            ' заполнение таблицы атрибутов существующими полями
            For i As Integer = 0 To pFlexGrid.Rows.Count - 1
                Dim newName As String
                ' проверка исходного имени
                If Not pFlexGrid.Item(0, i).Value Is Nothing Then
                    nameField = pFlexGrid.Item(0, i).Value.ToString
                End If
                ' проверка формирование нового имени поля
                If Not pFlexGrid.Item(1, i).Value Is Nothing Then
                    fieldMappingText = pFlexGrid.Item(1, i).Value.ToString
                    ' ReplaceSymbols receives the upper-cased new names accepted in earlier rows;
                    ' when it changes a name, a notice is shown and the returned name replaces the
                    ' cell text.
                    newName = App.FieldService.ReplaceSymbols(fieldMappingText, newNameList, fieldMapping)
                    If Not fieldMappingText = newName Then
                        labMessage.Text = App.StringTable.Lookup(59437)
                    End If
                    pFlexGrid.Item(1, i).Value = newName
                    newNameList.Add(newName.ToUpper)
                End If
                ' проверка типа
                If Not pFlexGrid.Item(2, i).Value Is Nothing Then
                    fldT = pFlexGrid.Item(2, i).Value.ToString
                    If Not fldT.ToUpper = App.StringTable.Lookup(8322).ToUpper Then
                        ' For any type other than the one from entry 8322, column 4 is overwritten
                        ' with the string table value 7799.
                        pFlexGrid.Item(4, i).Value = App.StringTable.Lookup(7799)
                    End If
                End If

            Next
        Catch
        End Try

        cmdFinish.Enabled = True

    End Sub

    Private Sub Fill_Tmp_Tables()
        '
        Dim layers As New Collection
        '
        Try
            ' LoadLayers returns a VB Collection, which is indexed from 1, so the loop runs from 1
            ' to Count.
            layers = App.LayerService.LoadLayers(iList)
            If Not layers Is Nothing Then

                If layers.Count > 0 Then
                    For i As Integer = 1 To layers.Count
                        cmbLay.Items.Add(layers.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub fill_table()
        ' Rows are cleared first, so an empty input name or a missing field list leaves the grid
        ' empty.
        pFlexGrid.Rows.Clear()

        Dim inputFile As String = Trim(cmbLay.Text)

        If inputFile.Length = 0 Then
            Exit Sub
        End If

        Dim attrList As List(Of String) = App.FieldService.GetFieldNamesList(inputFile, App.StringTable.Lookup(8148), False)

        Dim fieldTypeName As String

        If attrList Is Nothing Then
            Exit Sub
        End If

        ' j counts only the rows actually added; fields whose type matches entry 8244 are skipped,
        ' so j is used as the row index instead of the loop position.
        Dim j As Integer = 0
        Dim iR As Integer = 0
        Dim iPR As Integer = 0

        For Each attrT As String In attrList

            ' GetFieldTypeName returns the type name and fills iR and iPR with the field's two
            ' size values.
            fieldTypeName = App.FieldService.GetFieldTypeName(inputFile, attrT, iR, iPR)


            If Not fieldTypeName = App.StringTable.Lookup(8244) Then
                ' инициализация строки в панели
                'Add method adds row to the end of collection
                Dim r As Integer = pFlexGrid.Rows.Add
                '
                pFlexGrid.Item(0, j).Value = attrT
                pFlexGrid.Item(1, j).Value = attrT
                pFlexGrid.Item(2, j).Value = fieldTypeName
                '
                If iR = 0 Then
                    ' A first size of 0 is replaced by 14; for example a field reported with iR =
                    ' 0 shows 14 in column 3.
                    pFlexGrid.Item(3, j).Value = 14
                Else
                    pFlexGrid.Item(3, j).Value = iR
                End If

                ' Only the type from entry 8322 keeps a second size, defaulting to 4 when iPR is
                ' 0; every other type gets 0.
                If fieldTypeName = App.StringTable.Lookup(8322) Then
                    If iPR = 0 Then
                        pFlexGrid.Item(4, j).Value = 4
                    Else
                        pFlexGrid.Item(4, j).Value = iPR
                    End If
                Else
                    pFlexGrid.Item(4, j).Value = 0
                End If
                j = j + 1
            End If
        Next
    End Sub

    Private Sub PFlexGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellEndEdit
        ' Events on the header row carry index -1 and are ignored.
        If e.RowIndex = -1 Then
            Exit Sub
        End If

        x = e.ColumnIndex
        y = e.RowIndex
        '
        Dim fullText As String = txtResult.Text
        ' The type is read in upper case so that it can be compared with the upper-cased entry
        ' 8322 below.
        Dim fieldType As String = pFlexGrid.Item(2, y).Value.ToString.ToUpper
        '
        If y > -1 Then
            If x = 1 Then
                Dim thisText As String = pFlexGrid.Item(x, y).Value.ToString
            ElseIf x = 3 Then
                ' A non-numeric first size is replaced by the value captured on entry, so the CInt
                ' in cmdFinish_Click receives a number.
                If Not IsNumeric(pFlexGrid.Item(x, y).Value.ToString) Then
                    pFlexGrid.Item(x, y).Value = thisDefault
                End If
            ElseIf x = 4 Then
                If fieldType = App.StringTable.Lookup(8322).ToUpper Then
                    If Not IsNumeric(pFlexGrid.Item(x, y).Value.ToString) Then
                        pFlexGrid.Item(x, y).Value = thisDefault
                    End If
                Else
                    ' The second size is forced to 0 for every type except the one from entry
                    ' 8322, where it is only checked to be numeric.
                    pFlexGrid.Item(x, y).Value = 0
                End If
            End If
        End If
        lay_fill()
    End Sub
    ''' <summary>
    ''' Handles both click and enter, so the cell position and its value before editing are recorded
    ''' however the cell is reached.
    ''' </summary>
    Private Sub PFlexGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick, pFlexGrid.CellEnter
        Try

            If e.RowIndex = -1 Then
                Exit Sub
            End If

            x = e.ColumnIndex
            y = e.RowIndex

            ' This value is what PFlexGrid_CellEndEdit puts back on invalid input and what the
            ' type list preselects.
            thisDefault = pFlexGrid.Item(x, y).Value.ToString
            lstOptions.Visible = False
            lstFields.Visible = False
            '
            If y > -1 Then
                lstOptions.Visible = False
                '
                If x = 1 Then
                ElseIf x = 2 Then
                    Dim cellRect As Rectangle = pFlexGrid.GetCellDisplayRectangle(x, y, True)
                    Dim oldText As String = pFlexGrid.Item(0, y).Value.ToString
                    Dim fullText As String = cmbLay.Text
                    Dim oldField As String = oldText
                    Dim sd As String
                    Dim ld As Integer = 0
                    Dim pd As Integer = 0
                    Dim j As Integer
                    ' The type is requested from the input layer by the row's original name, but
                    ' the list below is built from the four fixed names.
                    sd = App.FieldService.GetFieldTypeName(fullText, oldField, ld, pd)
                    Dim i As Integer = pFlexGrid.Left + cellRect.Left
                    Dim z As Integer = pFlexGrid.Top + cellRect.Top
                    Dim cellWidth As Integer = pFlexGrid.Item(x, y).Size.Width
                    '
                    Dim infoArr() As String = _
                New String() {App.StringTable.Lookup(59400), App.StringTable.Lookup(59413), App.StringTable.Lookup(59391), App.StringTable.Lookup(59428)}

                    lstOptions.DataSource = infoArr

                    If lstOptions.Items.Count > 5 Then
                        ' The list height is 15 per item up to 80; with the four type names it is
                        ' 4 × 15 = 60 before scaling by DefaultScale.
                        j = 80
                    Else
                        j = lstOptions.Items.Count * 15
                    End If
                    '

                    lstOptions.Location = New Point(i, z)
                    lstOptions.Width = cellWidth
                    lstOptions.Height = CInt(j * App.ProductConstants.DefaultScale)
                    lstOptions.SelectedItem = thisDefault

                    lstOptions.Visible = True
                ElseIf x = 3 Or x = 4 Then

                End If
            End If
        Catch
        End Try
    End Sub

End Class
