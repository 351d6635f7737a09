' Builds polygons, multipoints or polylines from a point layer and its fields, depending on the
' mode string given to the constructor. The constructor picks the help page and caption for the
' mode, limits loaded layers to points and fills the input list. Picking an input layer refills
' the field lists. Picking an output path fills the result box. After each change checkStatus
' enables or disables Finish. Finish passes the layer and field names to the AlneRix.CYVOVOOutRun
' method for the mode, records or clears the result path, shows the result dialog and closes the
' wizard.
Imports System.IO
Imports GeoCore

Public Class PointsToPolylinesZMWizard
#Region "Переменные"
    ''' <summary>
    ''' Путь к папке со справкой
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help\Treatment"
    ''' <summary>
    ''' Типы слоев, используемые в мастере
    ''' </summary>
    Private m_lstTypes As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' Mode key read by the constructor and by cmdFinish_Click; any value other than the two
    ''' literal checks falls through to polylines.
    ''' </summary>
    Private m_strName As String
#End Region ' Переменные

#Region "Конструкторы"
    ''' <summary>
    ''' Конструктор 
    ''' </summary>
    Public Sub New(ByVal sFun As String)
        ' Call the Windows Forms Form Designer support procedure.
        InitializeComponent()

        Me.m_strName = sFun

        ' Add any initialization after the InitializeComponent() call.
        Dim sFile As String

        ' For example, "PointsToMultipoints" gives PointsToMultipoints.htm and a multipoint
        ' caption, while "PointsToPolylinesZM" or an empty string gives the polyline page.
        If ( Me.m_strName = "PointsToPolygons"  ) Then
        
            sFile = "file://" & helpPath & "/PointsToPolygons.htm"
            Me.Text = "Построение полигонов по точкам и таблице"
        
        ElseIf ( Me.m_strName = "PointsToMultipoints" ) Then
            
            sFile = "file://" & helpPath & "/PointsToMultipoints.htm"
   
            Me.Text = "Построение мультиточек по точкам и таблице"
            
        Else
                        
            sFile = "file://" & helpPath & "/PointsToPolylinesZM.htm"
   
            Me.Text = "Построение полилиний по точкам и таблице"
            
        End If
        
        helpBrowser.Navigate( sFile )

        ' заполним список допустипых для обработки типов слоев    
        Me.m_lstTypes = New List(Of GeoType)
        ' Point is the only type listed, and fillCombos passes this list to LoadLayers, so it must
        ' be filled before that call below.
        m_lstTypes.Add(GeoType.Point)

        Me.labMessage.Text = ""

        ' fillCombos shows any error in a message box, and a failed layer load leaves the input
        ' list empty.
        Call fillCombos()
    End Sub
#End Region ' Конструкторы

#Region "Обработчики страницы 'Параметры'"
    ''' <summary>
    ''' Выбор входного слоя
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try

            ' Используем диалог
            Dim fdg As New GeoCore.Tools.ValbeLix()
            ' The dialog opens at the last remembered input location and shows only entries that
            ' onInputFilter accepts.
            Dim indPath As String = App.AppGlobals.Settings.inputDialogPath
            fdg.SetPath(indPath)
            fdg.Filter = AddressOf onInputFilter

            fdg.ShowDialog()
            Dim item As GeoFileItem = fdg.GeoFileItem

            ' No item means the dialog was left without a choice, so the list and saved path stay
            ' unchanged.
            If (item Is Nothing) Then
                Return
            End If

            Dim str As String


            str = item.FullFeatureName
            ' For a shapefile the full file name is remembered; for other types only its folder
            ' is.
            If (item.FileType = GeoCore.GeoFileType.Shapefile) Then
                App.AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
            End If

            ' Each pick appends a new entry, even when the name is already listed. Selecting it
            ' changes the combo text, which refills the field lists through cmbLay_TextChanged.
            Me.cmbLay.Items.Add(str)

            Dim ilast As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = ilast

            checkStatus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub 'cmdInputLayer_Click

    ''' <summary>
    ''' Фильтр входных слоев: только точечные
    ''' </summary>
    Private Function onInputFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    ''' <summary>
    ''' Фильтр выходных слоев
    ''' </summary>
    Private Function onOutputFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Or is not short-circuit, so both sides are evaluated; an item passes if it is either a
        ' shapefile or a MapInfo layer.
        Return item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or item.GeoItem.FileType = GeoCore.GeoFileType.MapInfo
    End Function

    'Выходной слой
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        ' Проверяем, чтобы диалог не вызывался до выбора входного слоя
        Try
            ' The output dialog runs only after an input layer is chosen.
            If (cmbLay.Text = String.Empty) Then
                MsgBox("Не выбран входной слой.", , "Ошибка")
                Return
            End If

            Dim fdg As New GeoCore.Tools.ValbeLix()
            Dim outDir As String = App.AppGlobals.Settings.outputDialogPath
            fdg.SetPath(outDir)
            fdg.Filter = AddressOf onOutputFilter
            ' Save returns Nothing when no output is chosen, and that leads to an empty result
            ' below.
            Dim item As GeoFileItem = fdg.Save()

            Dim strResult As String
            If (Not item Is Nothing) Then


                If (item.FileType = GeoCore.GeoFileType.FileGDB) Then
                    ' A geodatabase result is the container plus the layer name. For example,
                    ' "D:\out.gdb" and "roads" give "D:\out.gdb\roads".
                    strResult = item.FullFileName & "\" & item.LayerName
                    App.AppGlobals.Settings.outputDialogPath = item.FullFileName
                Else
                    strResult = item.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
                End If


                ' Only a path that PathValidator accepts is checked against the project's layers;
                ' a name already in use is rejected by emptying the result.
                If App.PathValidator.IsValidPath(strResult, ".mif") Then
                    Dim bAllow As Boolean = App.LayerService.IsLayerFileValid(strResult)

                    If Not bAllow Then
                        MsgBox("Слой с таким именем подключен в проекте. Введите другое имя слоя: " & strResult, )
                        strResult = String.Empty
                    End If
                End If


            Else
                strResult = String.Empty
            End If

            ' BuildResultPath runs even on an empty result, and its return value goes into
            ' txtResult, whose TextChanged handler calls checkStatus again.
            Dim sbResult As String = App.LayerService.BuildResultPath(strResult)

            Me.txtResult.Text = sbResult


            checkStatus()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' After a failure the output box is emptied, so Finish is disabled until a new output
            ' is chosen.
            Me.txtResult.Text = String.Empty
            Return

        End Try
    End Sub 'cmdResult_Click

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim objTool As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, "DuplicateObjects")
        Dim strInput As String = Me.cmbLay.Text
        Dim strResult As String = Me.txtResult.Text

        ' Order, link, Z and M may be empty strings here, because checkStatus requires only the
        ' input, output and ID.
        Dim strID As String = Me.cmbID.Text
        Dim strOrder As String = Me.cmbOrder.Text
        Dim strLink As String = Me.cmbLink.Text
        Dim strZCoord As String = Me.cmbZ.Text
        Dim strMCoord As String = Me.cmbM.Text

        Dim mid As Integer

        ' The same mode strings as in the constructor pick the method. The arguments go in the
        ' order input, result, ID, order, Z, M, link.
        If Me.m_strName = "PointsToPolygons" Then
            mid = objTool.PointsToPolygons(strInput, strResult, strID, strOrder, strZCoord, strMCoord, strLink)
        ElseIf Me.m_strName = "PointsToMultipoints" Then
            mid = objTool.PointsToMultipoints(strInput, strResult, strID, strOrder, strZCoord, strMCoord, strLink)
        Else
            mid = objTool.PointsToPolylines(strInput, strResult, strID, strOrder, strZCoord, strMCoord, strLink)
        End If

        ' A return of 0 counts as success and stores the result path; any other value clears
        ' ResultPath.
        If mid = 0 Then
            Call App.ResultStore.SaveResultPath(strResult)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Объекты успешно сформированы." 'Результаты построения
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Операция прервана из-за возникших ошибок."
        End If
        ' Показываем окно результатов
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()


        ' The wizard is closed and disposed only after the result dialog returns.
        Me.Close()
        Me.Dispose()

    End Sub 'cmdFinish_Click

    ''' <summary>
    ''' Кнопка закрыть
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub 'cmdClose_Click
#End Region ' Обработчики страницы 'Параметры'

#Region "Обработчики страницы 'Справка'"

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub


    ''' <summary>
    ''' Runs for both typing and list selection. fillIDCombo clears every field list, so earlier
    ''' field choices are lost whenever the layer text changes.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' заполняем названия полей выбранного входного слоя и значений
        fillIDCombo()

        Me.checkStatus()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Me.checkStatus()
    End Sub

#End Region '  Обработчики страницы 'Справка'


#Region "Служебные методы"
    ''' <summary>
    ''' Проверка на заполненность всех полей
    ''' </summary>
    Private Sub checkStatus()
        ' Проверяем наличие входного слоя
        Dim strInput As String = Me.cmbLay.Text

        ' Checks run in this order: empty input, input rejected by PathValidator, empty output,
        ' empty ID. The first failure sets the message and disables Finish. For example, a valid
        ' input and output with no ID shows the ID message.
        If Trim(strInput).Length = 0 Then
            Me.labMessage.Text = "Не задан входной слой."
            Me.cmdFinish.Enabled = False
            Return
        End If

        ' Проверяем наличие выходного слоя
        Dim strDest As String = Me.txtResult.Text


        Dim strTmp As String = strInput
        Dim strTmp2 As String = ".mif"
        ' The same PathValidator call and ".mif" argument as the output dialog; a rejected input
        ' is reported like a missing one.
        Dim isok = App.PathValidator.IsValidPath(strTmp, strTmp2)

        If Not isok Then
            Me.labMessage.Text = "Не задан входной слой."
            Me.cmdFinish.Enabled = False
            Return
        End If
        ' Проверяем наличие выходной папки
        If Trim(strDest).Length = 0 Then
            Me.labMessage.Text = "Не задан выходной слой."
            Me.cmdFinish.Enabled = False
            Return
        End If
        If cmbID.Text.Length = 0 Then
            Me.labMessage.Text = "Не задан ID точек" 'ID точек
            Me.cmdFinish.Enabled = False
            Return
        End If
        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Заполнение списка входных слоев
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillCombos()
        ' This empty collection is replaced by whatever LoadLayers returns.
        Dim tables As Collection = New Microsoft.VisualBasic.Collection()

        Try

            tables = App.LayerService.LoadLayers(Me.m_lstTypes)

            If Not tables Is Nothing Then

                If tables.Count > 0 Then
                    ' добавьте все возможные таблицы
                    Dim icnt As Integer = tables.Count

                    Dim j1 As Integer
                    ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
                    For j1 = 1 To icnt

                        Me.cmbLay.Items.Add(tables.Item(j1))
                    Next

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub fillIDCombo()
        Dim layname As String = cmbLay.Text
        ' An empty layer name returns before clearing, so the previous field lists stay in place.
        If layname.Length = 0 Then Exit Sub

        cmbID.Items.Clear()
        cmbOrder.Items.Clear()
        cmbLink.Items.Clear()
        cmbZ.Items.Clear()
        cmbM.Items.Clear()
        cmbID.Text = ""
        cmbOrder.Text = ""
        cmbLink.Text = ""
        cmbZ.Text = ""
        cmbM.Text = ""
        ' The first field list fills both ID and Link; only Link gets a leading blank entry, so a
        ' link field can be left unset while ID cannot.
        Dim lfs As List(Of String) = App.FieldService.GetFieldNamesList(layname, App.StringTable.Lookup(8196), False)
        ' If either query returns Nothing, the remaining lists stay cleared and empty.
        If lfs Is Nothing Then Exit Sub

        Dim l As Integer = cmbLink.Items.Add("")
        For Each s As String In lfs
            cmbID.Items.Add(s)
            l = cmbLink.Items.Add(s)
        Next

        ' The second field list fills Order, Z and M. Order starts with a blank entry, and Z and M
        ' start with the text of string table entry 58030.
        lfs = App.FieldService.GetFieldNamesList(layname, App.StringTable.Lookup(8183), False)
        If lfs Is Nothing Then Exit Sub
        Dim k As Integer = cmbOrder.Items.Add("")
        Dim iz As Integer = cmbZ.Items.Add(App.StringTable.Lookup(58030))
        Dim im As Integer = cmbM.Items.Add(App.StringTable.Lookup(58030))
        For Each s As String In lfs
            k = cmbOrder.Items.Add(s)
            iz = cmbZ.Items.Add(s)
            im = cmbM.Items.Add(s)
        Next
    End Sub
#End Region


    ''' <summary>
    ''' Picking an ID can complete the required fields, so Finish is rechecked.
    ''' </summary>
    Private Sub cmbID_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        checkStatus()
    End Sub
End Class
