Imports System.IO

''' <summary>
''' Wizard that converts a polygon layer into a line layer, with an optional output label file, a
''' vertex snapping tolerance and a field to assign to the lines.
''' </summary>
Public Class PolygonToPolylineAdvancedWizard
    ''' <summary>
    ''' Полный путь к каталогу данных для выполнения запроса
    ''' </summary>    
    Private dataPath As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Types of processed layer
    ''' </summary>
    ''' <remarks></remarks>
    Private processLayerTypes As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' processLayerTypes must be filled before uploadPolygonLayerNames, which passes it to
    ''' LoadLayers.
    ''' </summary>
    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все функции инициализации после вызова InitializeComponent().        
        Dim filename As String = App.StringTable.Lookup(26263) + dataPath + App.StringTable.Lookup(94913)
        helpBrowser.Navigate(filename)

        ' Add types of processed layer
        processLayerTypes = New List(Of GeoCore.GeoType)
        ' Processed layer must be polygon type
        processLayerTypes.Add(GeoCore.GeoType.Polygon)
        ' Clear form messages
        labMessage.Text = ""
        ' Add polygon layers to combobox
        uploadPolygonLayerNames()
    End Sub

#Region " Обработка событий контроллов "
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' --- Создаем новый диалог 
            Dim fileBrowser As New GeoCore.Tools.ValbeLix
            ' --- Устанавливаем текущим каталогом каталог входных данных
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath

            fileBrowser.SetPath(dialogPath)
            ' Отфильтровываем только полигональные слои
            fileBrowser.Filter = AddressOf Layer_Filter
            ' --- Показываем диалоговое окно и получаем результат выбора
            Dim res As DialogResult = fileBrowser.ShowDialog()

            ' --- Если произошел выбор
            Dim selectedItem As GeoCore.GeoFileItem = fileBrowser.GeoFileItem
            ' Cancelling leaves the list and the saved dialog path untouched.
            If selectedItem Is Nothing Then Return
            ' --- Получаем полное имя слоя
            Dim layName As String = selectedItem.FullFeatureName
            ' Запоминаем каталог для следующего прохода диалога
            If selectedItem.FileType = GeoCore.GeoFileType.Shapefile Then
                ' A shapefile item keeps its full file name as the next dialog path, while other
                ' types keep only the containing directory.
                App.AppGlobals.Settings.inputDialogPath = selectedItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
            End If
            ' Добавляем в список имя слоя
            cmbLay.Items.Add(layName)
            ' A layer picked twice is added twice. The new entry is always last, so Count - 1 is
            ' its index.
            Dim idx As Integer = cmbLay.Items.Count - 1
            ' Set as curent
            cmbLay.SelectedIndex = idx
            ' Update form
            labelControlsUpdate()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
        End Try
    End Sub

    Private Function Layer_Filter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' The open dialog lists only polygon layers.
        If item.GeoItem.GeoType = GeoCore.GeoType.Polygon Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function Layer_UWFilter(item As GeoCore.Tools.FileItem) As Boolean
        ' The save dialogs list only shapefiles and geobase layers.
        If item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be chosen until an input layer is named.
            If cmbLay.Text = String.Empty Then
                 MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If
            ' --- Создаем новый диалог 
            Dim fileBrowser As New GeoCore.Tools.ValbeLix
            ' --- Устанавливаем текущим каталогом каталог выходных данных
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath

            fileBrowser.SetPath(dialogPath)
            ' Отфильтровываем только шейп-файлы и слои файловой геобазы
            fileBrowser.Filter = AddressOf Layer_UWFilter
            ' --- Показываем диалоговое окно и получаем результат выбора
            Dim selectedItem As GeoCore.GeoFileItem = fileBrowser.Save()

            ' --- Получаем полное имя слоя
            Dim layName As String
            ' --- Если произошел выбор
            If selectedItem IsNot Nothing Then
                If selectedItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase the layer is addressed as file name, a separator from the
                    ' string table, then layer name. Other types use the file name alone.
                    layName = selectedItem.FullFileName + App.StringTable.Lookup(5310) + selectedItem.LayerName
                    ' Запоминаем каталог для следующего прохода диалога
                    App.AppGlobals.Settings.outputDialogPath = selectedItem.FullFileName
                Else
                    layName = selectedItem.FullFileName
                    ' Запоминаем каталог для следующего прохода диалога
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
                End If
                ' Проверяем результат выбора: все ли нормлаьно (может быть, папка в Open Dialog?)
                Dim isvalid As Boolean = App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586))
                ' Only a name that fails IsLayerFileValid is cleared. A name that fails
                ' IsValidPath still reaches BuildResultPath unchanged.
                If isvalid Then
                    ' Проверяем наличие выходного слоя, если есть получаем подтверждение удаления слоя
                    Dim canOutput As Boolean = App.LayerService.IsLayerFileValid(layName)
                    If Not canOutput Then
                        MsgBox(App.StringTable.Lookup(45431) + layName, MsgBoxStyle.OkOnly)
                        layName = String.Empty
                    End If
                End If
            Else
                layName = String.Empty
            End If
            ' Полное имя слоя результата
            Dim Resultfname As String = App.LayerService.BuildResultPath(layName)
            ' Добавляем в список имя слоя
            txtResult.Text = Resultfname
            ' Update form
            labelControlsUpdate()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output fires TextChanged, which disables Finish again.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        ' Get input param values
        ' Полигональный слой
        Dim polygonsLayer As String = cmbLay.Text
        ' Линейный слой
        Dim resultLayer As String = txtResult.Text
        ' Error messages
        Dim message As String = ""

        ' When the input layer fails the check, the message goes to the result dialog and the
        ' wizard closes without running the conversion.
        If Not App.InputValidator.CheckLayerSelection(polygonsLayer, message, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        ' Таблица меток на выходе
        Dim attrMap As String = txtLabResult.Text
        ' Допуск для квантования линий
        Dim stratch As Double
        ' A blank or non-numeric tolerance does not stop the run; the input layer's own tolerance
        ' is used instead. IsNumeric and CDbl follow the current culture, so the decimal separator
        ' depends on the machine.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            stratch = CDbl(Trim(txtTolerance.Text))
        Else
            stratch = App.LayerService.GetDefaultFuzzyTolerance(polygonsLayer)
        End If
        ' Добавляемое поле
        Dim appendedField As String = cmbFields.Text
        ' Execute convertion
        Dim ress As Integer = outRun.PolygonsToPolylinesAdvanced(polygonsLayer, resultLayer, stratch, attrMap, appendedField)
        ' Only a zero return counts as success. Any other value clears the stored result path
        ' instead of saving the new one.
        If ress = 0 Then
            App.ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The result dialog opens at the wizard's top-left corner, belongs to the wizard's owner
        ' and is modal, so the wizard only closes after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Changing the input layer reloads its fields, resets the tolerance to that layer's value and
    ''' re-checks the form. Any tolerance typed earlier is lost.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        getLayerFields()
        uploadMainParams()
        labelControlsUpdate()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        labelControlsUpdate()
    End Sub
    Private Sub txtLabResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLabResult.TextChanged

    End Sub
    ''' <summary>
    ''' Keys that FilterKeyChar marks as handled never reach the text box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim toleranceBox As System.Windows.Forms.TextBox = DirectCast(sender, TextBox)
        Dim Key As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(toleranceBox, Key, False)
    End Sub
    ''' <summary>
    ''' Tolerance does not gate Finish; this only refreshes messages and units.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        labelControlsUpdate()
    End Sub
    ''' <summary>
    ''' Reset restores the layer's own tolerance. It does nothing while the input is blank or its
    ''' path is invalid.
    ''' </summary>
    Private Sub cmbResetFuzzy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbResetFuzzy.Click
        uploadMainParams()
    End Sub
#End Region

#Region " Вспомогательные методы "

    ''' <summary>
    ''' Upload deafult parameters
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uploadMainParams()
        Dim selectedLayerName As String = cmbLay.Text
        If Trim(selectedLayerName).Length = 0 Then Return
        ' GetTolerance is called only for a path that passes validation.
        If Not App.PathValidator.IsValidPath(selectedLayerName, App.StringTable.Lookup(1586)) Then Return
        ' Get systen tolerance
        txtTolerance.Text = App.LayerService.GetDefaultFuzzyTolerance(selectedLayerName).ToString()
    End Sub

    ''' <summary>
    ''' Upload layers with geometry type "Polygon"
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uploadPolygonLayerNames()
        Dim layList As New Collection
        Try
            ' A Nothing result or an exception leaves the list as it was, and the form still
            ' opens.
            layList = App.LayerService.LoadLayers(processLayerTypes)
            If layList Is Nothing Then Return
            If layList.Count > 0 Then
                Dim I As Integer
                Dim ly As Integer = layList.Count
                ' Collection items are indexed from 1, so the loop runs from 1 to Count.
                For I = 1 To ly
                    cmbLay.Items.Add(layList.Item(I))
                Next
            End If
        Catch ex As Exception
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Select the output labels layer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdOutLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutLabel.Click
        Try
            If cmbLay.Text = String.Empty Then
                 MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Return
            End If
            ' --- Создаем новый диалог 
            Dim fileBrowser As New GeoCore.Tools.ValbeLix
            ' --- Устанавливаем текущим каталогом каталог выходных данных
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath

            fileBrowser.SetPath(dialogPath)
            ' Отфильтровываем только шейп-файлы и слои файловой геобазы
            fileBrowser.Filter = AddressOf Layer_UWFilter
            ' --- Показываем диалоговое окно и получаем результат выбора
            Dim selectedItem As GeoCore.GeoFileItem = fileBrowser.Save()

            ' --- Получаем полное имя слоя
            Dim layName As String
            ' --- Если произошел выбор
            If selectedItem IsNot Nothing Then
                If selectedItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    layName = selectedItem.FullFileName + App.StringTable.Lookup(5310) + selectedItem.LayerName
                    ' Запоминаем каталог для следующего прохода диалога
                    App.AppGlobals.Settings.outputDialogPath = selectedItem.FullFileName
                Else
                    layName = selectedItem.FullFileName
                    ' Запоминаем каталог для следующего прохода диалога
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(selectedItem.FullFileName)
                End If
                ' Проверяем результат выбора: все ли нормлаьно (может быть, папка в Open Dialog?)
                Dim isvalid As Boolean = App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586))
                If isvalid Then
                    ' Проверяем наличие выходного слоя, если есть получаем подтверждение удаления слоя
                    Dim canOutput As Boolean = App.LayerService.IsLayerFileValid(layName)
                    If Not canOutput Then
                        MsgBox(App.StringTable.Lookup(45431) + layName, MsgBoxStyle.OkOnly)
                        layName = String.Empty
                    End If
                End If
            Else
                layName = String.Empty
            End If
            ' Полное имя слоя результата
            Dim Resultfname As String = App.LayerService.BuildResultPath(layName)
            ' Добавляем в список имя слоя
            txtLabResult.Text = Resultfname
            ' Update form
            labelControlsUpdate()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtLabResult.Text = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Update contorls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub labelControlsUpdate()
        ' Finish is enabled only when the input name is non-blank, the input path is valid and the
        ' output name is non-blank. The label file and the field are optional. The first failing
        ' check supplies the message.
        Dim nam As String = cmbLay.Text
        If Trim(nam).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If
        Dim rs As Boolean = App.PathValidator.IsValidPath(nam, App.StringTable.Lookup(1586))
        If Not rs Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If
        ' The units label is refreshed only after the input path passes the check, so an invalid
        ' name keeps the previous units.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(nam)
        Dim res As String = txtResult.Text
        If Trim(res).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

#End Region

#Region "ver 4.5"
    ''' <summary>
    ''' Upload fields to combobox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getLayerFields()
        Dim layName As String = cmbLay.Text
        ' A blank name returns before the clear, so the previous field list stays in place.
        If layName.Length = 0 Then Return
        ' Clear fields combobox
        cmbFields.Items.Clear()
        cmbFields.Text = ""
        Dim fieldList As List(Of String) = App.FieldService.GetFieldNamesList(layName, App.StringTable.Lookup(8196), True)
        If fieldList Is Nothing Then Return
        For Each fld As String In fieldList
            cmbFields.Items.Add(fld)
        Next
    End Sub

#End Region
End Class
