''' <summary>
''' A wizard form that builds point grids inside the polygons of a chosen layer. The user picks an
''' input polygon layer and an output location. The user also sets the grid cell size, either as a
''' number or as an integer field. The rotation angle is set in one of four modes. The form controls
''' hold all state. Every change of layer, result, size or angle reruns ЗаполнитьГипсометрию, which
''' shows the first problem found in labMessage and enables cmdFinish only when all checks pass.
''' cmdFinish_Click then hands the collected values to CYVOVOOutRun.PointGridsInPolygons and reports
''' the outcome in the shared result dialog.
''' </summary>
Public Class PointGridsInPolygonsWizard
#Region "Перменные"
    ''' <summary>
    ''' VB runs field initializers before the constructor body, so this help folder path is already
    ''' set when the constructor builds the help page address.
    ''' </summary>
    Dim m_strHelpPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help"
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to limit the layers listed in cmbLay.
    ''' </summary>
    Dim AllowableGeoTypes As List(Of GeoCore.GeoType)
#End Region


#Region "Конструктор класса"
    Public Sub New()
        ' Этот вызов является обязательным для конструктора форм Windows.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

        'устанавливаем путь к файлам помощи для InternetExplorer
        Dim strHelpPage As String = "file:///" + m_strHelpPath + "\index.html"
        ' The help pane opens index.html from the workspace Help folder as a local file URL.
        Me.helpBrowser.Navigate(strHelpPage)

        'добавляем допустимые типы
        AllowableGeoTypes = New List(Of GeoCore.GeoType)()
        ' Polygon is the only type added, so only polygon layers are offered.
        AllowableGeoTypes.Add(GeoCore.GeoType.Polygon)


        'заполняем сообщения
        labMessage.Text = ""

        'заполняем комбо-бокс тип угла поворота
        cmbAngleFrom.Items.Add(My.Resources.rsAngleFromText)
        cmbAngleFrom.Items.Add(My.Resources.rsAngleFromAttributeText)
        cmbAngleFrom.Items.Add(My.Resources.rsAngleFromTangent)
        cmbAngleFrom.Items.Add(My.Resources.rsAngleFromTan4)

        ' The default mode is a numeric angle typed in txtAngle.
        cmbAngleFrom.Text = My.Resources.rsAngleFromText

        ' Runs after the angle list is filled, so the layer list is loaded into a fully prepared
        ' form.
        ZapolnitKombik()

    End Sub
#End Region

#Region "Обработчики событий"
    'ВЫБОР ВХОДНОГО СЛОЯ
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        ' Any failure in the dialog or settings is shown as a message, and the layer list stays as
        ' it was if the failure comes before the add.
        Try

            'объявляем переменную
            Dim LayerName As String
            Dim GeoFI As GeoCore.GeoFileItem


            '=== выбираем слой в стандартном диалоговом окне
            Dim fdlg As New GeoCore.Tools.ValbeLix()

            'устанавливаем путь к последнему каталогу и фильтр
            Dim strPath As String = App.AppGlobals.Settings.inputDialogPath
            fdlg.SetPath(strPath)
            ' The dialog opens in the last input folder and lists only items for which
            ' AllowableFileItem returns True.
            fdlg.Filter = AddressOf AllowableFileItem

            'показываем диалговое окно
            fdlg.ShowDialog()

            'получаем выбранный слой
            GeoFI = fdlg.GeoFileItem
            ' A cancelled dialog returns Nothing, and nothing is changed.
            If GeoFI Is Nothing Then Exit Sub

            'устанавливаем имя входного слоя
            LayerName = GeoFI.FullFeatureName

            'smart set input dialog path
            If GeoFI.FileType = GeoCore.GeoFileType.FileGDB Then
                ' For a file geodatabase the geodatabase itself is remembered, so the next dialog
                ' opens inside it. For other files the folder is remembered, e.g. data\a.tab
                ' stores data.
                App.AppGlobals.Settings.inputDialogPath = GeoFI.FullFileName
            Else
                Dim strDirName As String = System.IO.Path.GetDirectoryName(GeoFI.FullFileName)
                App.AppGlobals.Settings.inputDialogPath = strDirName
            End If

            'добавляем слой в комбобокс и выбираем его
            Dim index As Integer

            ' The name is added even if it is already listed, so picking the same layer twice
            ' gives two entries. The new entry is selected at the last position. That changes
            ' cmbLay.Text, which raises cmbLay_TextChanged and refills the field lists before the
            ' check below.
            index = cmbLay.Items.Add(LayerName)
            index = cmbLay.Items.Count() - 1
            cmbLay.SelectedIndex = index

            'проверяем пригодность
            ЗаполнитьГипсометрию()

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ' проверка типа геообъекта на допустимость
    Private Function AllowableFileItem(ByVal фИнфо As GeoCore.Tools.FileItem) As Boolean

        ' Input filter: accepts an item only when its geometry is Polygon.
        Return (фИнфо.GeoItem.GeoType = GeoCore.GeoType.Polygon)

    End Function
    '
    Private Function ПроверитьВыбораКаталога(ByVal фИнфо As GeoCore.Tools.FileItem) As Boolean

        ' Output filter: accepts file geodatabase and CSV items only.
        Return (фИнфо.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or фИнфо.GeoItem.FileType = GeoCore.GeoFileType.CSV)

    End Function
    '
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            'объявляем переменные
            Dim LayerName As String

            'проверяем заполнено ли имя слоя гипс
            If Me.cmbLay.Text = String.Empty Then
                ' An output cannot be chosen until an input layer name is present.
                MsgBox(My.Resources.rsLayerNameNotFilled, MsgBoxStyle.OkOnly, "Внимание")
                Exit Sub
            End If


            '=== выбираем слой в стандартном диалоговом окне
            Dim fdlg As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix()

            'устанавливаем путь к выходному каталогу и фильтр
            Dim strPath As String = App.AppGlobals.Settings.outputDialogPath
            fdlg.SetPath(strPath)
            ' The save dialog opens in the last output folder and is limited by
            ' ПроверитьВыбораКаталога.
            fdlg.Filter = AddressOf ПроверитьВыбораКаталога

            'На проверку файла
            Dim fi As GeoCore.GeoFileItem = fdlg.Save()

            ' Save returns Nothing on cancel. LayerName is then empty, and BuildResultPath below
            ' still runs with the empty name.
            If fi IsNot Nothing Then

                'устанавливаем имя выходного слоя
                If fi.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase the layer name is appended to its path, e.g. out.gdb and
                    ' pts give out.gdb\pts.
                    LayerName = fi.FullFileName & "\" & fi.LayerName
                    App.AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    LayerName = fi.FullFileName
                    'smart set input dialog path
                    Dim strDirName As String = System.IO.Path.GetDirectoryName(fi.FullFileName)
                    App.AppGlobals.Settings.outputDialogPath = strDirName
                End If


                ' проверяем на наличие файла
                Dim path = LayerName
                Dim sch As String = ".TAB"

                Dim bsch As Boolean
                ' The existing-file check runs only when IsValidPath accepts the name with ".TAB".
                bsch = App.PathValidator.IsValidPath(path, sch)

                '
                If bsch Then

                    Dim fileName As Boolean
                    fileName = App.LayerService.IsLayerFileValid(LayerName)

                    ' When IsLayerFileValid rejects the name, a message is shown and the name is
                    ' cleared, so the result path is built from an empty string.
                    If fileName = False Then
                        MsgBox("Файл с именем " & LayerName)
                        LayerName = String.Empty
                    End If

                End If


            Else
                LayerName = String.Empty
            End If


            'формируем выходной файл
            Dim strResult As String = App.LayerService.BuildResultPath(LayerName)
            ' Setting the text raises txtResult_TextChanged when the value changes. The explicit
            ' call below also covers the case where it is unchanged.
            txtResult.Text = strResult

            'обновляем состояние элементов
            ЗаполнитьГипсометрию()

        Catch ex As System.Exception
            MsgBox(ex.Message)
            ' Clearing the result on error makes validation disable cmdFinish.
            txtResult.Text = String.Empty
        End Try
    End Sub
    'ВЫПОЛНЕНИЕ
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        'открываем оболочку для выполнения
        Dim objOutOfWizardApp As New AlneRix.CYVOVOOutRun(True, "Сетки точек в полигонах")

        'получаем параметры
        '
        Dim inLayer As String = cmbLay.Text
        Dim resultLayer As String = txtResult.Text
        '
        Dim errorMessage As String = ""
        ' On a failed layer check, the shared result dialog shows the message at this form's
        ' position. The wizard then closes without building anything.
        If Not App.InputValidator.CheckLayerSelection(inLayer, errorMessage, "") Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = errorMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual

            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top

            ' Uses this form's owner, so the result dialog belongs to the same parent window.
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()

            Exit Sub
        End If

        'получаем значение угла

        Dim AngleFrom As String

        'получаем выбранный тип угла
        AngleFrom = cmbAngleFrom.Text

        'получаем параметры размера ячейки
        '
        Dim TextSizeGrid As Double
        '
        Dim LayerSizeGrid As String
        ' Exactly one of the size pair carries meaning. A checked box sends a field name with size
        ' 0; otherwise it sends the typed number with an empty field name. The typed value
        ' converts because cmdFinish is only enabled when it is numeric and greater than zero.
        If Me.chkSize.Checked = True Then
            LayerSizeGrid = Me.cmbSize.Text
            TextSizeGrid = 0
        Else
            TextSizeGrid = Convert.ToDouble(Trim(Me.txtSize.Text))
            LayerSizeGrid = String.Empty
        End If

        '
        Dim TextAngle As Double
        Dim LayerAngle As String
        '
        Dim AngleType As String
        ' Attribute mode sends a field name with angle 0. Manual mode sends the typed number with
        ' no field. The two tangent modes send neither. Any other text, including an empty one,
        ' falls to the tangent mode.
        If AngleFrom = My.Resources.rsAngleFromAttributeText Then
            '
            AngleType = My.Resources.rsAngleFromAttributeText
            LayerAngle = cmbAngle.Text
            TextAngle = 0
            '
        ElseIf AngleFrom = My.Resources.rsAngleFromText Then
            '
            AngleType = My.Resources.rsAngleFromText


            ' Manual angle text is not checked by validation, so a non-numeric entry such as "abc"
            ' is sent as 0.
            If IsNumeric(Trim(Me.txtAngle.Text)) = True Then
                TextAngle = Convert.ToDouble(Trim(Me.txtAngle.Text))
            Else
                TextAngle = 0
            End If
            '
            LayerAngle = String.Empty
            '
        ElseIf AngleFrom = My.Resources.rsAngleFromTan4 Then
            AngleType = My.Resources.rsAngleFromTan4
            TextAngle = 0
            LayerAngle = String.Empty
        Else
            AngleType = My.Resources.rsAngleFromTangent
            TextAngle = 0
            LayerAngle = String.Empty
        End If


        'выполнение построения сеток точек
        Dim errCode As Integer
        ' A return code of 0 means success; any other value is treated as an error.
        errCode = objOutOfWizardApp.PointGridsInPolygons(inLayer, resultLayer, AngleType, TextSizeGrid, LayerSizeGrid, TextAngle, LayerAngle)


        If errCode = 0 Then 'если нет ошибки
            ' Only a successful run stores the result path; an error clears it.
            App.ResultStore.SaveResultPath(resultLayer)
            'выводим сообщение
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.rsSuccessfullyFinish
        Else 'если есть ошибка
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.rsFinishedWithError
        End If

        ' The result dialog is placed over the wizard, shown modally, and the wizard closes once
        ' it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual

        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Close()

    End Sub
    ' КНОПКА ВЫХОД
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    'ВЫБОР ИМЕНИ ГИПС
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Both typing and list selection land here. Field lists are rebuilt before validation because
    ''' the checks read cmbSize and cmbAngle.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged

        'заполняем комбокс размер ячейки и тип угла
        ЗаполнитьРазмерУклон()
        ЗаполнитьГипсометрию()
    End Sub
    'ИЗМЕНЕНИЕ ТЕКСТА В ПОЛЕ РЕЗУЛЬТАТА
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ЗаполнитьГипсометрию()
    End Sub
    'обработка события перехода в другой слой
    Private Sub cmbSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSize.SelectedIndexChanged

    End Sub
    'обработка события перехода в другой слой
    Private Sub cmbAngle_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAngle.SelectedIndexChanged

    End Sub
    '
    Private Sub cmbSize_TextChanged(sender As Object, e As EventArgs) Handles cmbSize.TextChanged, cmbSize.SelectedIndexChanged
        ЗаполнитьГипсометрию()
    End Sub
    '
    Private Sub cmbAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbAngle.TextChanged, cmbAngle.SelectedIndexChanged
        ЗаполнитьГипсометрию()
    End Sub
#End Region

#Region "Процедуры и функции"
    'ЗАПОЛНЯЕТ КОМБО-БОКС СПИСКОМ СЛОЕВ
    Private Sub ZapolnitKombik()

        Dim col As New Collection

        ' Errors while loading layers are shown in a message box, and the list may stay empty or be
        ' only partly filled.
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to
            ' Count.
            col = App.LayerService.LoadLayers(AllowableGeoTypes)
            If col Is Nothing Then
                Exit Sub
            End If

            If col.Count > 0 Then
                For index As Integer = 1 To col.Count
                    Me.cmbLay.Items.Add(col(index))
                Next index
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' An empty layer name returns before anything is cleared, so the old field lists stay.
    ''' Otherwise both combos are emptied first, so a layer with no Integer fields leaves them
    ''' empty. Validation then blocks cmdFinish in the field-based size or angle modes.
    ''' </summary>
    Private Sub ЗаполнитьРазмерУклон()

        Dim Layname As String = cmbLay.Text
        Dim listsize As List(Of String)
        'если строка имя слоя пустая выходим
        If Layname.Length = 0 Then
            Return
        End If

        '
        cmbSize.Items.Clear()
        cmbAngle.Items.Clear()
        '
        cmbSize.Text = ""
        cmbAngle.Text = ""
        ' для выбранного слоя определяем список полей
        listsize = App.FieldService.GetFieldNamesList(Layname, "Integer", False)
        '
        If listsize Is Nothing Then
            Exit Sub
        End If
        '
        'заполняем размеры ячейки
        For Each fldName As String In listsize
            ' The same Integer field names feed both the cell size list and the angle list.
            Dim index As Integer = cmbSize.Items.Add(fldName)
            index = cmbAngle.Items.Add(fldName)
        Next
        '

    End Sub

    ' обработка переключателя размера ячейки
    Private Sub chkSize_CheckedChanged(sender As Object, e As EventArgs) Handles chkSize.CheckedChanged
        ' Only the control matching the chosen size source is shown, and validation reruns because
        ' its size check depends on this box.
        If chkSize.Checked Then
            txtSize.Visible = False
            cmbSize.Visible = True
        Else
            txtSize.Visible = True
            cmbSize.Visible = False

        End If

        ЗаполнитьГипсометрию()

    End Sub

    'проверка ввода диапазонов

    Private Sub txtSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)

        Dim ch As Char = e.KeyChar

        e.Handled = App.NativeMethods.FilterKeyChar(tb, ch, False)



    End Sub
    '
    Private Sub txtSize_TextChanged(sender As Object, e As EventArgs)
        ЗаполнитьГипсометрию()
    End Sub

    ' проверяем ввод угловой точности

    Private Sub txtAngle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSize.KeyPress, txtAngle.KeyPress
        ' One handler serves both txtSize and txtAngle. A True result from FilterKeyChar marks the
        ' key as handled, so the character is not entered.
        Dim tb As TextBox = CType(sender, TextBox)

        Dim ch As Char = e.KeyChar

        e.Handled = App.NativeMethods.FilterKeyChar(tb, ch, False)
    End Sub

    ''' <summary>
    ''' Edits in either box revalidate, though only txtSize affects the outcome.
    ''' </summary>
    Private Sub txtAngle_TextChanged(sender As Object, e As EventArgs) Handles txtSize.TextChanged, txtAngle.TextChanged
        ЗаполнитьГипсометрию()
    End Sub
    '
    Private Sub cmbAngleFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngleFrom.SelectedIndexChanged
        ' Manual mode shows txtAngle, attribute mode shows cmbAngle, and both tangent modes hide
        ' both controls.
        If cmbAngleFrom.Text = My.Resources.rsAngleFromText Then
            txtAngle.Visible = True
            cmbAngle.Visible = False

        ElseIf cmbAngleFrom.Text = My.Resources.rsAngleFromAttributeText Then
            txtAngle.Visible = False
            cmbAngle.Visible = True
        Else
            txtAngle.Visible = False
            cmbAngle.Visible = False
        End If
    End Sub
#End Region

#Region "Управление состоянием элементов"

    ' ФУНКЦИЯ ОПРЕДЕЛЕНИЯ ВОЗМОЖНОСТИ НАЖАТИЯ НА ВЫПОЛНЕНИЕ
    Private Sub ЗаполнитьГипсометрию()

        ' Checks run in a fixed order, and the first failure sets its message, disables cmdFinish
        ' and stops. For example, with a valid layer and result, the box unchecked and txtSize
        ' "0", the message is rsFieldSizeIsInvalid.
        Dim strLay As String = cmbLay.Text

        ' проверяем пустое ли имя слоя
        If Trim(strLay).Length = 0 Then
            labMessage.Text = My.Resources.rsBadLayerName
            cmdFinish.Enabled = False
            Exit Sub
        End If
        '
        Dim path = strLay
        Dim sch As String = ".TAB"

        Dim bsch As Boolean
        ' The layer name must pass IsValidPath with ".TAB" before units or later checks are
        ' reached.
        bsch = App.PathValidator.IsValidPath(path, sch)

        '
        If bsch = False Then

            labMessage.Text = My.Resources.rsLayerForNameNotFound
            cmdFinish.Enabled = False
            Exit Sub

        End If
        '
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(strLay)
        '
        Dim namefile As String = txtResult.Text

        'проверяем пустой ли результирующий файл
        If Trim(namefile).Length = 0 Then
            labMessage.Text = My.Resources.rsNoResultLayer
            cmdFinish.Enabled = False
            Exit Sub
        End If
        '
        If chkSize.Checked = True Then
            If Trim(cmbSize.Text).Length = 0 Then
                labMessage.Text = My.Resources.rsNoForSizeLayer '"Нет слоя для размера ячейки"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            ' An empty or non-numeric size fails, as does zero or a negative value such as "-5";
            ' "2.5" passes.
            If IsNumeric(Trim(txtSize.Text)) = True Then
                Dim dSize As Double = Convert.ToDouble(Trim(txtSize.Text))
                If dSize <= 0 Then
                    labMessage.Text = My.Resources.rsFieldSizeIsInvalid
                    cmdFinish.Enabled = False
                    Exit Sub

                End If
            Else
                labMessage.Text = My.Resources.rsFieldSizeIsInvalid
                cmdFinish.Enabled = False
                Exit Sub

            End If

        End If

        ' A field is required only in attribute angle mode.
        If cmbAngleFrom.Text = My.Resources.rsAngleFromAttributeText Then
            If Trim(cmbAngle.Text).Length = 0 Then
                labMessage.Text = My.Resources.rsNoFieldForAngle '"Нет поля для угла кадра"
                cmdFinish.Enabled = False
                Exit Sub
            End If

        End If

        ' Reached only when every check passes, so the message is cleared and cmdFinish enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub



#End Region

End Class
