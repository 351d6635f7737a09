' A wizard form that takes an input polygon layer and an output file or layer, then runs the
' deepest-point computation from AlneRix on them. On construction it loads a help page into the
' embedded browser and fills the layer combo with polygon layers from the layer service. The input
' button can append another layer chosen in a file dialog. Each change to the combo text or the
' output box reruns setControlProperty, which enables the finish button only when both inputs pass
' its checks. The finish handler validates the selection, runs the computation, records or clears
' the result path, shows the shared result dialog and closes the form.
Imports AlneRix

Public Class PolygonToDeepestPointWizard
    ''' <summary>
    ''' Directory prefix made of the workspace directory and a string-table entry; the constructor
    ''' uses it only to build the help page address.
    ''' </summary>
    Private pd As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers; the constructor fills it with the single entry Polygon.
    ''' </summary>
    Private inLayerType As List(Of GeoCore.GeoType)
    Public Sub New()
        InitializeComponent()
        ' The help page address is the file scheme, then pd, then another table string, so the
        ' page is looked up under the workspace directory.
        Dim url As String = "file:///" + pd + App.StringTable.Lookup(78393)
        helpBrowser.Navigate(url)
        inLayerType = New List(Of GeoCore.GeoType)
        inLayerType.Add(GeoCore.GeoType.Polygon)
        Me.labMessage.Text = ""
        ' Must run after inLayerType is filled, since LoadLayers receives that list.
        Call fillLayerCmb()
    End Sub
#Region "Заполнение комбо бокса слоями в контейнере"
    Private Sub fillLayerCmb()
        Dim layers As New Collection
        ' On any exception the list keeps whatever was added so far, and a message box shows the
        ' error.
        Try
            layers = App.LayerService.LoadLayers(inLayerType)
            If Not (layers Is Nothing) Then
#Region "Есть слои"
                If layers.Count > 0 Then
                    ' Collection is one-based, hence 1 To Count; a Nothing or empty result adds no
                    ' items.
                    For i As Integer = 1 To layers.Count
                        Dim n = cmbLay.Items.Add(layers(i))
                    Next
                End If
#End Region
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region
#Region "Входные данные"
    Private Sub loadInputLayer(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            '2. Диалог выбора входного слоя или шейп-файла при 
            '   необходимости(вызывается событием нажатия на кнопку-диалог)
            Dim FileDialog As New GeoCore.Tools.ValbeLix
            Dim dir As String = App.AppGlobals.Settings.inputDialogPath
            FileDialog.SetPath(dir)
            FileDialog.Filter = AddressOf filterPolygon           '4.4.1
            ' A cancelled dialog is handled through GeoFileItem being Nothing below, where the
            ' handler leaves without touching the combo or the saved path.
            Dim result As System.Windows.Forms.DialogResult = FileDialog.ShowDialog
            Dim sItemModel As GeoCore.GeoFileItem = FileDialog.GeoFileItem
            If sItemModel Is Nothing Then
                Exit Sub
            End If
            Dim layName As String = sItemModel.FullFeatureName
            ' For a FileGDB item the remembered dialog path is the full file name itself; for
            ' other types it is only the containing directory.
            If sItemModel.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = sItemModel.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName((sItemModel.FullFileName))
            End If
            ' The name is appended even if it is already listed, so the combo can hold duplicates.
            cmbLay.Items.Add(layName)
            Dim selInd As Integer = cmbLay.Items.Count - 1
            ' Selecting the last index picks the newly added entry, which also raises TextChanged.
            cmbLay.SelectedIndex = selInd
            Call setControlProperty()  '4.4.2.3
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#Region "Фильтры"
    ''' <summary>
    ''' Input dialog filter: accepts only items whose geometry type is Polygon.
    ''' </summary>
    Private Function filterPolygon(ByVal DialogItem As GeoCore.Tools.FileItem) As Boolean
        Return DialogItem.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function
    ''' <summary>
    ''' Output dialog filter: accepts FileGDB or Shapefile items whatever their geometry type.
    ''' </summary>
    Private Function filterVectorPolygon(ByVal DialogItem As GeoCore.Tools.FileItem) As Boolean
        Return DialogItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
               DialogItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function
#End Region
#End Region
#Region "Выбор файла/слоя для вывода"
    Private Sub setPointsFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output can be chosen only once the combo has text; otherwise a message shows and
            ' nothing changes.
            If Me.cmbLay.Text = String.Empty Then
                Dim msgRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim FileDialog As New GeoCore.Tools.ValbeLix
            Dim dir As String = App.AppGlobals.Settings.outputDialogPath
            FileDialog.SetPath(dir)
            FileDialog.Filter = AddressOf filterVectorPolygon     'здесь логика выбора слоя или фаила в зависимости от типа 
            Dim FileResult As GeoCore.GeoFileItem = FileDialog.Save()
            Dim fs, resText As String
            Dim val, ex As Boolean
            If Not (FileResult Is Nothing) Then
                If FileResult.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A layer inside a container file is encoded as file, separator, layer.
                    fs = FileResult.FullFileName + App.AppGlobals.LayerSign + FileResult.LayerName
                    App.AppGlobals.Settings.outputDialogPath = FileResult.FullFileName
                Else
                    fs = FileResult.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName((FileResult.FullFileName))
                End If
                ' The layer file check runs only when the path is valid; if it fails, a message
                ' shows and fs is emptied.
                val = App.PathValidator.IsValidPath((fs), App.StringTable.Lookup(1586))
                If val = True Then
                    ex = App.LayerService.IsLayerFileValid(fs)
                    If ex = False Then
                        Dim msgRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) + fs)
                        fs = String.Empty
                    End If
                End If
            Else
                ' A cancelled save dialog leaves fs empty, which still goes through
                ' BuildResultPath.
                fs = String.Empty
            End If
            resText = App.LayerService.BuildResultPath(fs)
            ' Setting the text raises polChanged, which already calls setControlProperty before
            ' the explicit call below.
            Me.txtResult.Text = resText
            setControlProperty()  '4.4.2.3
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the box on error also disables the finish button through TextChanged.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub
#End Region
#Region "Обработчик основной функции-исполнителя"
    Private Sub apply(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim resText, linLayName, polygonsLay As String
        Dim ret As Integer
        Dim mRes As DialogResult
        linLayName = Me.cmbLay.Text
        polygonsLay = Me.txtResult.Text
        resText = ""
        ' On failure CheckLayerSelection fills resText, which is shown in the result dialog, and
        ' the form closes without running the computation.
        If Not App.InputValidator.CheckLayerSelection(linLayName, resText, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = resText
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            mRes = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else
            '99. Запуск алгоритма, возврат результата, помещение результатов в слои, показ результатов
            '   Выполнение в AlneRix
            ret = outRun.PolygonsToDeepestPoints(linLayName, polygonsLay)
            ' A return of 0 counts as success and the output path is saved; any other value clears
            ' ResultStore.ResultPath.
            If ret = 0 Then
                App.ResultStore.SaveResultPath(polygonsLay)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If
#Region "Показываем результат"
            ' The shared dialog is placed at this form's top-left corner and given the same owner.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            mRes = App.AppContext.MainForms.ResultDialog.ShowDialog()
            ' The form is closed and disposed after a run, so a new instance is needed for another
            ' one.
            Me.Close()
            Me.Dispose()
#End Region
        End If
    End Sub

#End Region
#Region "Обработчик нажатия кнопки Закрыть"
    Private Sub closeForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region
#Region "Обработчики и функции доступности автоматики управления"
    ''' <summary>
    ''' Empty; selection changes also change the text, and changedLinLay2 handles that.
    ''' </summary>
    Private Sub changedLinLay(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub changedLinLay2(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        setControlProperty()

    End Sub

    Private Sub polChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        '3. Доступность кнопки Выполнить
        setControlProperty()
    End Sub

#Region "Доступность кнопки выполнения и сообщения об ошибках ввода"
    ''' <summary>
    ''' Checks run in order: blank input name, invalid input path, blank output; the first failure
    ''' sets its message and disables finish. Example: an input of three spaces trims to length 0,
    ''' so the first message shows and the path check is skipped.
    ''' </summary>
    Private Sub setControlProperty()
        Dim linName, polName As String
        Dim valcheck As Boolean
        linName = Me.cmbLay.Text
        Dim valres As String = Trim(linName)
        If (valres.Length = 0) Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        polName = Me.txtResult.Text
        ' The path check gets the untrimmed name, while the blank check above used the trimmed
        ' one.
        valcheck = App.PathValidator.IsValidPath((linName), App.StringTable.Lookup(1586))
        If valcheck = False Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        valres = Trim(polName)
        ' The output is only tested for blankness here; its validity is checked when it is chosen
        ' in setPointsFile.
        If (valres.Length = 0) Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
        Else
            Me.labMessage.Text = ""
            Me.cmdFinish.Enabled = True
        End If
    End Sub
#End Region

#End Region

End Class
