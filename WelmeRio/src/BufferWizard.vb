''' <summary>
''' A form that collects the settings for a buffer run and then starts it through
''' AlneRix.CYVOVOOutRun.Buffer. The settings are an input layer, an output location, a fixed
''' distance or a distance field, dissolve fields and an aggregation function for each field. The
''' chosen input layer goes into cmbLay, and every text change there calls changeInputLayer, which
''' refills the field combos and the rule grid for that layer. Every edit that can change validity
''' calls finishBlock, which is the only code that turns cmdFinish on or off. The last clicked grid
''' cell is held in flxColLast/flxRolLast between pFlexGrid_CellClick and the list click handlers
''' that write the picked value back into that cell.
''' </summary>
Public Class BufferWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so App.AppContext.Workspace must already
    ''' exist when the form is created. The path is joined by plain concatenation, so DirectoryPath
    ''' has to end with a separator.
    ''' </summary>
    Dim helpBrowserSource As String = App.AppContext.Workspace.Info.DirectoryPath + "VelriVan.xml"
    Dim geoTypeList As List(Of GeoCore.GeoType)

    Dim cmdLastUsed As Boolean = False
    ''' <summary>
    ''' Column and row of the last grid cell clicked, set only in pFlexGrid_CellClick and read by
    ''' lstOptions_Click and lstFields_Click.
    ''' </summary>
    Dim flxColLast As Integer
    Dim flxRolLast As Integer
    Sub New()

        ' Р’С‹Р·РѕРІ СЌС‚РѕР№ РїСЂРѕС†РµРґСѓСЂС‹ С‚СЂРµР±СѓРµС‚СЃСЏ РґРёР·Р°Р№РЅРµСЂРѕРј.
        InitializeComponent()

        ' Р”РѕР±Р°РІР»РµРЅС‹ РєРѕРјР°РЅРґС‹ РёРЅРёС†РёР°Р»РёР·Р°С†РёРё РїРѕСЃР»Рµ РІС‹Р·РѕРІР° InitializeComponent().
        Dim filePath = "file://" + helpBrowserSource + App.StringTable.Lookup(55281)
        helpBrowser.Navigate(filePath)

        ' These four geometry types are the same four that selFilterFileInput accepts, so the
        ' preloaded layers and the browse dialog offer the same kinds of layers. The list must be
        ' filled before setInputLayers runs, because it is passed to LoadLayers.
        geoTypeList = New List(Of GeoCore.GeoType)
        geoTypeList.Add(GeoCore.GeoType.Polygon)
        geoTypeList.Add(GeoCore.GeoType.Polyline)
        geoTypeList.Add(GeoCore.GeoType.Point)
        geoTypeList.Add(GeoCore.GeoType.Multipoint)

        labMessage.Text = ""

        setInputLayers()
    End Sub
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' A cancelled dialog leaves GeoFileItem as Nothing and the handler returns with
            ' nothing changed.
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim direct = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(direct)
            dlg.Filter = AddressOf selFilterFileInput
            Dim res = dlg.ShowDialog
            Dim geoItem = dlg.GeoFileItem
            If geoItem Is Nothing Then Return
            Dim shortLayerName = geoItem.FullFeatureName
            ' A file geodatabase is itself a folder, so its own path is remembered as the next
            ' start folder. For a file, the containing directory is remembered instead.
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                ' РЅР° РїР°РїРєСѓ
                App.AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                ' РЅР° С„Р°Р№Р»
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' The same layer can be added more than once. Selecting the new last index puts its
            ' name into cmbLay.Text, which raises TextChanged and so runs changeInputLayer and
            ' finishBlock for the new layer.
            Dim iL = cmbLay.Items.Add(shortLayerName)
            Dim last = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = last
        Catch ex As Exception
            Dim res = MsgBox(ex.Message)
        End Try
    End Sub
    Private Function selFilterFileInput(geoItem As GeoCore.Tools.FileItem) As Boolean
        ' Or rather than OrElse means all four comparisons are evaluated. An item passes when its
        ' geometry type is any of the four.
        Return geoItem.GeoItem.GeoType = GeoCore.GeoType.Polygon Or geoItem.GeoItem.GeoType = GeoCore.GeoType.Polyline Or geoItem.GeoItem.GeoType = GeoCore.GeoType.Point Or geoItem.GeoItem.GeoType = GeoCore.GeoType.Multipoint
    End Function
    Private Function selFilterFileOutput(geoItem As GeoCore.Tools.FileItem) As Boolean
        ' Output targets are filtered by container type, file geodatabase or shapefile, not by
        ' geometry.
        Return geoItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or geoItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function
    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output location is only asked for once an input layer has been chosen.
            If cmbLay.Text = String.Empty Then
                MsgBox("Set input layer and try again.", MsgBoxStyle.OkOnly, "Вы чего?")
                Return
            End If
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim direct = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(direct)
            dlg.Filter = AddressOf selFilterFileOutput
            Dim geoItem = dlg.Save
            Dim outputLayer As String
            If geoItem IsNot Nothing Then
                ' For a geodatabase the layer path is the database path plus a backslash plus the
                ' layer name, for example "C:\d\a.gdb" and "buf" give "C:\d\a.gdb\buf". For a
                ' shapefile the file path is used as it is.
                If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    outputLayer = geoItem.FullFileName + "\" + geoItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    outputLayer = geoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If
                ' РџСЂРѕРІРµСЂРєР° РЅР°Р»РёС‡РёСЏ РЅРµ РїРѕР·РІРѕР»СЏРµС‚ РїРµСЂРµР·Р°РїРёСЃР°С‚СЊ СЃСѓС‰РµСЃС‚РІСѓСЋС‰РёР№ СЃР»РѕР№
                Dim checkLayerPresence As Boolean = App.PathValidator.IsValidPath(outputLayer, App.StringTable.Lookup(1586))
                ' Access rights are checked only when the path validates. If the check fails, the
                ' output is cleared to an empty string and that empty value is passed on.
                If checkLayerPresence = True Then
                    Dim checkRights As Boolean = App.LayerService.IsLayerFileValid(outputLayer)
                    If checkRights = False Then
                        MsgBox("Нет прав доступа к слою " + outputLayer)
                        outputLayer = String.Empty
                    End If
                End If
            Else
                ' A cancelled save dialog also yields an empty output layer.
                outputLayer = String.Empty
            End If
            Dim resultPath = App.LayerService.BuildResultPath(outputLayer)
            ' Setting txtResult.Text raises TextChanged, which already runs finishBlock once
            ' before the explicit call below.
            txtResult.Text = resultPath
            finishBlock()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the text makes finishBlock fail its output check through TextChanged, so
            ' Finish is disabled after any error.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim cyvovoOutrun As New AlneRix.CYVOVOOutRun(True, "Buffer")
        Dim iL = cmbLay.Text
        Dim oL = txtResult.Text
        Dim errorString As String = ""
        ' If the input layer fails validation, the error text is shown in the shared result dialog
        ' and this form is closed and disposed without running the buffer.
        Dim permission As Boolean = App.InputValidator.CheckLayerSelection(iL, errorString, "")
        If permission = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorString
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If
        Dim bufDistance As Double = 0
        ' Empty or non-numeric text leaves the distance at 0, for example "" gives 0. Numeric text
        ' is converted with CDbl, so the decimal separator follows the current culture.
        If IsNumeric(txtBufferDistance.Text) Then
            bufDistance = CDbl(txtBufferDistance.Text)
        End If
        ' The trimmed name of the distance field is passed alongside the numeric distance, and
        ' both go to Buffer.
        Dim funcRuleStr = Trim(cmbFields.Text)
        Dim dissolve As Boolean = chkDissolve.Checked

        '  РџРѕР»СѓС‡РµРЅРёРµ СЃРїРёСЃРєР° РїРѕР»РµР№ РґР»СЏ СЂР°СЃС‚РІРѕСЂРµРЅРёСЏ =0
        Dim i As Integer
        Dim listDissolveFields As New List(Of String)
        Dim listDissolveStr As String = String.Empty
        ' Each item is followed by the looked-up separator, so the string keeps a trailing
        ' separator. For items A and B it is "A"+sep+"B"+sep, and for an empty list it is an empty
        ' string.
        For i = 0 To DissolveList.Items.Count - 1 'СЃРїРёСЃРѕРє Р°С‚СЂРёР±СѓС‚РѕРІ РґР»СЏ СЂР°СЃС‚РІРѕСЂРµРЅРёСЏ
            listDissolveFields.Add(DissolveList.Items.Item(i).ToString)
            listDissolveStr = listDissolveStr + DissolveList.Items.Item(i).ToString + App.StringTable.Lookup(5274)
        Next

        ' СЃРїРёСЃРѕРє РїСЂР°РІРёР» РѕР±СЂР°Р±РѕС‚РєРё РїРѕР»РµР№
        Dim attrFuncList As New Dictionary(Of String, String)
        Dim funcRule As String = String.Empty
        ' Only rows with a non-empty function are used, and the first row for a given field name
        ' wins. Rows POP/MEAN and NAME/COUNT give "POP"+s1+"MEAN"+s2+"NAME"+s1+"COUNT"+s2, where
        ' s1 and s2 are the two looked-up strings.
        For i = 0 To pFlexGrid.RowCount - 1
            Dim fieldName As String = pFlexGrid.Rows(i).Cells(0).Value.ToString
            Dim funcName As String = pFlexGrid.Rows(i).Cells(1).Value.ToString
            If Len(funcName) <> 0 Then
                If Not attrFuncList.ContainsKey(fieldName) Then
                    attrFuncList.Add(fieldName, funcName)
                    funcRule = funcRule + fieldName + App.StringTable.Lookup(7802) + funcName + App.StringTable.Lookup(5274)
                End If
            End If
        Next
        Dim multyFeatFlag As Boolean = chkMulti.Checked
        ' The dissolve field string is built and passed even when chkDissolve is off. The separate
        ' dissolve flag tells Buffer whether to use it.
        Dim returnCode = cyvovoOutrun.Buffer(iL, oL, bufDistance, funcRuleStr,
                                          dissolve, listDissolveStr, funcRule, multyFeatFlag)

        ' A return code of 0 is the only case treated as success. It records the output path, and
        ' any other code clears the stored result path.
        If returnCode = 0 Then
            App.ResultStore.SaveResultPath(oL)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Вы сможете работать с результатами" + vbCrLf +
              "         при выходе из ВИС ""ГеоПриложения"""
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Ошибка ! Расчет не выполнен"
        End If
        ' The shared dialog is placed at this form's top-left corner and given the same owner.
        ' This form closes only after the modal dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        Dim resDialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' TextChanged is handled instead of SelectedIndexChanged, so a typed path also refreshes the
    ''' field lists. changeInputLayer runs first so that finishBlock checks the refreshed cmbFields.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        changeInputLayer()
        finishBlock()
    End Sub
    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        finishBlock()
    End Sub
    Private Sub pFlexGrid_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try
            ' Clicks on the column header row, index -1, are ignored.
            If e.RowIndex = -1 Then Return
            ' получение значения ячейки для контроля
            flxColLast = e.ColumnIndex
            flxRolLast = e.RowIndex
            ' If reading the cell throws, for example on an empty cell value, the Catch ends the
            ' handler silently and no list is shown.
            Dim cellValue As String = pFlexGrid.Item(flxColLast, flxRolLast).Value.ToString
            lstOptions.Visible = False
            lstFields.Visible = False
            If flxRolLast > -1 Then
                lstOptions.Visible = False
                ' Only the function column, column 1, gets a drop-down. The list is placed over
                ' the cell by adding the grid's Left/Top to the cell rectangle, so lstOptions has
                ' to share the grid's parent.
                If flxColLast = 1 Then

                    Dim rec As Rectangle = pFlexGrid.GetCellDisplayRectangle(flxColLast, flxRolLast, True)
                    Dim fieldName = pFlexGrid.Item(0, flxRolLast).Value.ToString
                    Dim layerName As String = cmbLay.Text
                    Dim fieldType As String = fieldName
                    Dim numb1 As Integer = 0
                    Dim numb2 As Integer = 0
                    Dim ftype = App.FieldService.GetFieldTypeName(layerName, fieldType, numb1, numb2)
                    Dim lvoX = pFlexGrid.Left + rec.Left
                    Dim lvoY = pFlexGrid.Top + rec.Top
                    Dim lvoW = pFlexGrid.Item(flxColLast, flxRolLast).Size.Width
                    Dim wh As Integer
                    Dim lvoH As Integer
                    Dim fieldListNumb() As String = {"MEAN", App.StringTable.Lookup(52252)}
                    Dim fieldListLit() As String = {"COUNT", App.StringTable.Lookup(53673), App.StringTable.Lookup(53688)}
                    ' Text fields get the COUNT-based choices and numeric fields get the
                    ' MEAN-based ones. For any other type, lstOptions keeps whatever DataSource it
                    ' had last.
                    If ftype = "ТЕКСТОВАЯ СТРОКА" Then
                        lstOptions.DataSource = fieldListLit
                    ElseIf ftype = "ЧИСЛОВОЕ ЗНАЧЕНИЕ" Then
                        lstOptions.DataSource = fieldListNumb
                    End If
                    ' The height is capped at 5 rows of 16 px, or 80. Otherwise it is 15 px per
                    ' item, so three items give 45, and the result is then multiplied by
                    ' DefaultScale.
                    If lstOptions.Items.Count > 5 Then
                        wh = 5 * 16 'нужно, чтобы СписокСтрок были - НЕ высота ячейки, а максивальное число записей строк
                    Else
                        wh = lstOptions.Items.Count * 15
                    End If
                    lstOptions.Location = New System.Drawing.Point(lvoX, lvoY)
                    lstOptions.Width = lvoW
                    lstOptions.Height = CInt(wh * App.ProductConstants.DefaultScale)
                    ' Preselecting the current value highlights it when the list opens.
                    lstOptions.SelectedItem = cellValue
                    lstOptions.Visible = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub lstOptions_Click(sender As System.Object, e As System.EventArgs) Handles lstOptions.Click
        ' Writes into the cell recorded by the last CellClick. Without an earlier click, both
        ' indices are still 0.
        pFlexGrid.Item(flxColLast, flxRolLast).Value = lstOptions.Text
        lstOptions.Visible = False
        finishBlock()
    End Sub
    Private Sub lstFields_Click(sender As System.Object, e As System.EventArgs) Handles lstFields.Click
        pFlexGrid.Item(flxColLast, flxRolLast).Value = lstFields.Text
        lstFields.Visible = False
        finishBlock()
    End Sub
    ''' Validation all fields and set status Finish button
    Private Sub finishBlock()
        ' Checks run in a fixed order. The first failure shows its message, disables Finish and
        ' returns, and Finish is enabled only when every check passes.
        Dim lay As String = cmbLay.Text
        If Trim(lay).Length = 0 Then
            labMessage.Text = "Что для свойства ""Входной слой"" выбрано не было"
            cmdFinish.Enabled = False
            Return
        End If
        If App.PathValidator.IsValidPath(lay, App.StringTable.Lookup(1586)) = False Then
            labMessage.Text = "Строка ""Входной слой""  for property should contain data source"
            cmdFinish.Enabled = False
            Return
        End If
        ' The units label is refreshed on every validation once the input path is valid, before
        ' the output is checked.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(lay)
        Dim res = txtResult.Text
        If Trim(res).Length = 0 Then
            labMessage.Text = "Строка ""Выходной слой"" should contain data source"
            cmdFinish.Enabled = False
            Return
        End If
        ' At least one of a distance or a distance field is required.
        If txtBufferDistance.Text.Length = 0 And cmbFields.Text.Length = 0 Then
            labMessage.Text = "Заполните поля 'Дистацию буфера' или 'Поля дистанции буфера'"
            cmdFinish.Enabled = False
            Return
        End If
        ' A field name is checked against the layer only when no distance text is given. When a
        ' distance is typed, cmbFields is not validated.
        If txtBufferDistance.Text.Length = 0 Then
            If cmbFields.Text.Length > 0 Then
                Dim pres = App.FieldService.CheckFieldExistence(lay, cmbFields.Text)
                If pres = False Then
                    labMessage.Text = App.StringTable.Lookup(55204)
                    cmdFinish.Enabled = False
                    Return
                End If
            End If
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub cmbFields_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFields.SelectedIndexChanged
    End Sub
    Private Sub cmbFields_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbFields.TextChanged
        finishBlock()
    End Sub
    Private Sub DissolveList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles DissolveList.SelectedIndexChanged
        ' With no selection the three buttons are disabled. With an empty list only Delete is
        ' disabled, and the move buttons keep their previous state.
        If DissolveList.Items.Count > 0 Then
            If DissolveList.SelectedItems.Count > 0 Then
                DeleteButton.Enabled = True
                MoveUpButton.Enabled = True
                MoveDownButton.Enabled = True
            Else
                DeleteButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = False
            End If
        Else
            DeleteButton.Enabled = False
        End If
    End Sub
    Private Sub DeleteButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteButton.Click
        Dim lstIdx As Integer
        ' Going backwards keeps the indices of unvisited items stable. With items 1 and 3 selected
        ' out of 5, item 3 is removed first and item 1 still points to the same entry.
        For lstIdx = DissolveList.Items.Count - 1 To 0 Step -1
            If DissolveList.GetSelected(lstIdx) Then
                DissolveList.Items.RemoveAt(lstIdx)
            End If
        Next lstIdx
        Call finishBlock()
    End Sub
    Private Sub MoveUpButton_Click(sender As System.Object, e As System.EventArgs) Handles MoveUpButton.Click ' CРґРІРёРЅСѓС‚СЊ РІРІРµСЂС…
        ' Only the first selected item (SelectedIndex) moves. Index 0 or no selection does
        ' nothing, and reselecting the new index lets repeated clicks keep moving the same item.
        If DissolveList.SelectedIndex > 0 Then
            Dim sRoad As String = DissolveList.SelectedItem.ToString
            Dim selIdx1 As Integer = DissolveList.SelectedIndex
            DissolveList.Items.RemoveAt(selIdx1)
            DissolveList.Items.Insert(selIdx1 - 1, sRoad)
            DissolveList.SelectedIndex = selIdx1 - 1
        End If
    End Sub
    Private Sub MoveDownButton_Click(sender As System.Object, e As System.EventArgs) Handles MoveDownButton.Click   ' СЃРґРІРёРЅСѓС‚СЊ РІРЅРёР·
        ' No selection or the last item does nothing. Otherwise the item is reinserted one place
        ' lower and reselected.
        If DissolveList.SelectedIndex >= 0 And DissolveList.SelectedIndex < DissolveList.Items.Count - 1 Then
            Dim sRoad As String = DissolveList.SelectedItem.ToString
            Dim selIdx1 As Integer = DissolveList.SelectedIndex
            DissolveList.Items.RemoveAt(selIdx1)
            DissolveList.Items.Insert(selIdx1 + 1, sRoad)
            DissolveList.SelectedIndex = selIdx1 + 1
        End If
    End Sub

    ''' <summary>
    ''' set input layers
    ''' </summary>
    Private Sub setInputLayers()
        ' LoadLayers returns a VB Collection, which is 1-based. Any error is shown in a message box
        ' and leaves cmbLay with whatever was added so far.
        Dim col = New Collection
        Try
            col = App.LayerService.LoadLayers(geoTypeList) ' return collection 
            ' A Nothing result leaves cmbLay empty and shows no message.
            If col Is Nothing Then Return
            ' заполнение comboBox 
            If col.Count > 0 Then
                Dim cnt As Integer = col.Count
                For i = 1 To cnt
                    cmbLay.Items.Add(col.Item(i))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' Смена входного слоя заставляет обновить списки полей по которым производится NNbuffer
    Private Sub changeInputLayer()
        Dim input As String = cmbLay.Text
        ' Empty input text leaves the previous field lists and grid untouched.
        If input.Length = 0 Then
            Exit Sub
        End If
        cmbFields.Items.Clear()
        cmbFields.Text = ""
        ' The distance-field combo is filled only with fields whose type name is "ТЕКСТОВАЯ
        ' СТРОКА".
        Dim fieldList As List(Of String) = App.FieldService.GetFieldNamesList(input, "ТЕКСТОВАЯ СТРОКА", False)
        If fieldList Is Nothing Then
            Return
        End If
        Dim fld As String
        For Each fld In fieldList
            Dim ff = cmbFields.Items.Add(fld)

        Next
        ' обновление списка полей для рассортировки
        fieldList = App.FieldService.GetFieldNamesList(input, App.StringTable.Lookup(8196), False)
        ' If either lookup returns Nothing, the method stops early. The later lists and the grid
        ' then still hold the previous layer's fields.
        If fieldList Is Nothing Then
            Return
        End If
        cmbDisFields.Items.Clear()
        Dim fldName As String
        For Each fldName In fieldList
            cmbDisFields.Items.Add(fldName)
        Next
        ' обновление строк Flex
        With pFlexGrid
            ' One grid row per dissolve candidate field. Column 0 holds the field name and column
            ' 1 a default function: COUNT for text fields, and MEAN for numeric and all other
            ' types.
            .RowCount = cmbDisFields.Items.Count

            Dim y As Double = 0 ' расчет размера flex по высоте
            If .RowCount > 0 Then y = pFlexGrid.Rows(0).Height
            Dim rowIDX As Integer
            For rowIDX = 0 To .RowCount - 1
                Dim fn As String = cmbDisFields.Items(rowIDX).ToString
                .Rows(rowIDX).Cells(0).Value = fn
                Dim fieldType As String = App.FieldService.GetFieldTypeName(cmbLay.Text, fn, 0, 0)
                If fieldType = "ЧИСЛОВОЕ ЗНАЧЕНИЕ" Then
                    .Rows(rowIDX).Cells(1).Value = "MEAN"
                ElseIf fieldType = "ТЕКСТОВАЯ СТРОКА" Then
                    .Rows(rowIDX).Cells(1).Value = "COUNT"
                Else
                    .Rows(rowIDX).Cells(1).Value = "MEAN"
                End If
                y = y + .Rows(rowIDX).Height
            Next

        End With

    End Sub
    Private Sub txtBufferDistance_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferDistance.KeyPress
        Dim ff As System.Windows.Forms.TextBox = sender
        Dim simbol As Char = e.KeyChar
        ' FilterKeyChar decides whether the key is allowed. When it returns True, Handled
        ' suppresses the character so it never reaches the text box.
        e.Handled = App.NativeMethods.FilterKeyChar(ff, simbol, False)
    End Sub
    Private Sub txtBufferDistance_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBufferDistance.TextChanged
        finishBlock()
    End Sub
    Private Sub cmbDisFields_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' The event is ignored when no item is selected, for example after the items are cleared.
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        ' Перенос выбранного поля в ListBox - список полей-кандидатов на рассортировку
        Dim idx = DissolveList.Items.Add(cmbDisFields.Text)
        cmbDisFields.Text = ""
    End Sub
    Private Sub chkDissolve_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDissolve.CheckedChanged
        ' Only the panel's visibility follows the checkbox. cmdFinish_Click reads
        ' chkDissolve.Checked and DissolveList separately.
        If chkDissolve.Checked Then
            panDissolve.Visible = True
        Else
            panDissolve.Visible = False
        End If
    End Sub
End Class
