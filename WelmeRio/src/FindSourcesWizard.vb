''' <summary>
''' A wizard form that takes an input database path and an output location, runs the FIND_SOURCES
''' job on them and reports the outcome in the shared result dialog. The input is picked with a
''' standard open dialog. The output is picked with a save dialog, checked, and passed to the layer
''' service, which builds the result path. Each change to the input text goes through
''' cmdResult_Change, which enables Finish only while the input box holds non-blank text. Both
''' pickers store their last folder in the application settings.
''' </summary>
Public Class FindSourcesWizard
    ''' <summary>
    ''' Help page path: the workspace folder joined with a string-table entry. It is built as the
    ''' form is created, before the constructor body navigates to it.
    ''' </summary>
    Private WC_html As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
#Region "Выбор оператора"

    Public Sub New()
        ' Этот вызов является обязательным для конструктора(Designer).
        InitializeComponent()

        'Этот код(вместо Form_Load()) добавляем после вызова InitializeComponent().
        helpBrowser.Navigate(App.StringTable.Lookup(26263) & WC_html & App.StringTable.Lookup(83923)) 'показываем страницу html в браузере
        ' Only polyline is registered as a geometry type that can be processed.
        g_GeoTypes = New List(Of GeoCore.GeoType)
        g_GeoTypes.Add(GeoCore.GeoType.Polyline)
        Me.labMessage.Text = "" ' очищаем текст
    End Sub

#End Region

#Region "Глобальные переменные"

    Private g_GeoTypes As List(Of GeoCore.GeoType) 'список типов геометрий, которые можно обрабатывать

#End Region

#Region "Вспомогательные ф-ии"
    ''' <summary>
    ''' Filter predicate: true when the item's geometry is a point.
    ''' </summary>
    Private Function sdoIsPointFunc(ByVal FileItem As GeoCore.Tools.FileItem) As Boolean
        Return (FileItem.GeoItem.GeoType = GeoCore.GeoType.Point)
    End Function

    ''' <summary>
    ''' Passed to the save dialog as its filter delegate; it tests the item's file type against
    ''' FileGDB.
    ''' </summary>
    Private Function sdoIsMdbOrFGDBFunc(ByVal FileItem As GeoCore.Tools.FileItem) As Boolean
        Return (FileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or FileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)
    End Function

#End Region


#Region "выбор БД"
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen once an input exists; with an empty input an error is
            ' shown and nothing changes.
            If (txtInputNetwork.Text = String.Empty) Then
                Dim rs As MsgBoxResult
                rs = MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, "Ошибка")
                Exit Sub
            End If
            'Предоставляем возможность выбора выходного файла
            Dim bfl As Boolean    'признак того, что файл существует
            Dim bret As Boolean   'признак успешного создания БД
            Dim pszFileName As String
            Dim etFDialog As New GeoCore.Tools.ValbeLix
            Dim InputPath As String = App.AppGlobals.Settings.outputDialogPath
            Dim FileItem As GeoCore.GeoFileItem
            etFDialog.SetPath(InputPath)
            etFDialog.Filter = AddressOf Me.sdoIsMdbOrFGDBFunc
            FileItem = etFDialog.Save
            'Проверяем выбор в диалоге, если пусто - сбрасываем и выходим
            Dim rh As String

            ' A null item means the save dialog was cancelled.
            If (Not FileItem Is Nothing) Then
                If (FileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                    ' For a FileGDB the name is the database path, a string-table separator and
                    ' the layer name, and the remembered folder is the database itself. For other
                    ' types it is the file, and its parent folder is remembered.
                    pszFileName = FileItem.FullFileName & App.StringTable.Lookup(5310) & FileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = FileItem.FullFileName
                Else : pszFileName = FileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(FileItem.FullFileName)
                End If
                bfl = App.PathValidator.IsValidPath(pszFileName, App.StringTable.Lookup(1586))
                ' When the path check passes, the layer file is tested; an invalid one shows a
                ' message and clears the name.
                If bfl Then 'если файл существует
                    bret = App.LayerService.IsLayerFileValid(pszFileName)
                    If Not bret Then MsgBox(App.StringTable.Lookup(45431) & pszFileName) : pszFileName = String.Empty
                End If
            Else
                'Отменено, сбрасываем
                pszFileName = String.Empty

            End If
            ' Reached on cancel, invalid file and success alike, so the result box is always
            ' rewritten with whatever BuildResultPath returns, including for an empty name.
            rh = App.LayerService.BuildResultPath(pszFileName)

            txtResult.Text = rh
            cmdResult_Change()
        Catch ex As Exception
            ' Any failure shows its message and empties the result box.
            Dim rs As MsgBoxResult
            rs = MsgBox(ex.Message)
            txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub


    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim etDLLRun As New AlneRix.CYVOVOOutRun(True, "FIND_SOURCES")


        Dim pszFileSRC As String = Me.txtInputNetwork.Text
        Dim pszFileTMP As String = Me.txtResult.Text
        ' The job reads the input path and writes to the result path; zero is the only return
        ' value treated as success.
        Dim nErr As Integer = etDLLRun.SDNFindSources(pszFileSRC, pszFileTMP)
        If nErr = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Работа программного модуля выполнена успешно."
        Else
            ' On failure the stored result path is cleared, along with the failure text.
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Проверьте правильность входных данных и повторите попытку запуска программы."
        End If

        ' The result dialog is placed at this form's top-left corner and given this form's owner,
        ' then shown modally; the wizard closes only after that dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region

#Region "управление"

    Private Sub tabWiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        cmdResult_Change()
    End Sub

    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtInputNetwork.TextChanged
        cmdResult_Change()
    End Sub

    Private Sub cmdResult_Change()
        ' Trim makes whitespace-only input count as empty; the result box is not checked, so
        ' Finish can be enabled with no output chosen.
        If Trim(txtInputNetwork.Text).Length = 0 Then
            Me.labMessage.Text = "Проверьте присвоение полей в БД"
            cmdFinish.Enabled = False
        Else
            Me.labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub
     
#End Region


#Region "Входная база данных (для индекса 0)"


    Private Sub cmdInputNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim pszFileNet As String
            Dim InputPath As String = App.AppGlobals.Settings.inputDialogPath
            Dim OpenFileDlg As New OpenFileDialog
            OpenFileDlg.Filter = "Файл персональной базы данных (mdb)|*.mdb|dbf файл (*.dbf)|*.dbf|Все файлы (*.*)|*.*"
            OpenFileDlg.DefaultExt = "*.mdb"
            OpenFileDlg.CheckPathExists = True
            OpenFileDlg.CheckFileExists = True
            OpenFileDlg.InitialDirectory = InputPath
            OpenFileDlg.FilterIndex = 0
            OpenFileDlg.Title = "Выберите входной файл"

            ' On cancel the input box is emptied, and its TextChanged handler then disables
            ' Finish.
            If (OpenFileDlg.ShowDialog = Windows.Forms.DialogResult.OK) Then
                pszFileNet = OpenFileDlg.FileName
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(OpenFileDlg.FileName)
            Else
                pszFileNet = String.Empty
            End If
            txtInputNetwork.Text = pszFileNet
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
            Exit Sub
        End Try
    End Sub

    Private Sub txtInputNetwork_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        cmdResult_Change()
    End Sub

    Private Sub txtInputNetwork_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim fi As TextBox = CType(sender, TextBox)
        Dim fe As Char = e.KeyChar
        ' The key is swallowed when FilterKeyChar returns true.
        e.Handled = App.NativeMethods.FilterKeyChar(fi, fe, False)
    End Sub
#End Region

End Class
