' Collects an ordered list of layer names and an output .gpkg path, then passes both to an export
' engine and reports the outcome. The constructor shows a help page and preloads layers into lst2;
' the add, delete and reorder buttons edit that list, and most changes end in CheckFinish, which
' enables cmdFinish only while the list has items and the output path is not blank. Finisher
' checks for GDAL, joins the list into one string, calls ExportToGeoPackage and shows the shared
' ResultDialog before closing. The last-used folders are kept in App.AppGlobals.Settings between
' runs.
Imports System.IO
Imports GeoCore
Imports GeoCore.Tools

Public Class ExportToGeoPackageWizard
    ' файл справки визарда
    Dim strURI As String = App.AppContext.Workspace.Info.DirectoryPath & ns.url_path_help_about

    ''' <summary>
    ''' The type list passed to LoadLayers when layers are preloaded into lst2.
    ''' </summary>
    Dim listCandidates As List(Of GeoType)
    Dim lstTypes As List(Of GeoType)
    Dim gsOutputGeoPackage As String

#Region "Start & Close Form"
    Sub New()
        InitializeComponent()
        'Show Help
        Dim navString As String = eng.http_file & strURI & eng.html
        helpBrowser.Navigate(navString)

        listCandidates = New List(Of GeoType)
        listCandidates.Add(GeoType.Raster)
        listCandidates.Add(GeoType.Vector)
        listCandidates.Add(GeoType.Vector)
        listCandidates.Add(GeoType.Table)
        lstTypes = New List(Of GeoType)
        lstTypes.Add(GeoType.Table)

        labMessage.Text = ""
        gsOutputGeoPackage = String.Empty

        ' Runs last because it reads listCandidates, which must already be filled.
        FillLayerSource()
    End Sub

    Private Sub FillLayerSource()
        Dim colItems As New Collection

        Try
            ' Модель нужна LoadLayers 
            colItems = App.LayerService.LoadLayers(listCandidates)
            ' If LoadLayers returns Nothing, lst2 stays as it is and no error is shown.
            If colItems Is Nothing Then Exit Sub
            Dim iFullCount As Integer = colItems.Count
            If iFullCount > 0 Then
                Dim iCount As Integer = colItems.Count
                ' A VB Collection is indexed from 1, so the loop runs 1 To Count rather than from
                ' 0.
                For jj As Integer = 1 To iCount
                    lst2.Items.Add(colItems(jj))
                Next
            End If
        Catch ex As Exception
            ' Items added before an exception stay in lst2.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used as the layer picker's filter, so only raster, vector or table items can be chosen.
    ''' </summary>
    Private Function IsIMports(ByVal Item As FileItem) As Boolean
        Return Item.GeoItem.GeoType = GeoType.Raster Or
            Item.GeoItem.GeoType = GeoType.Vector Or
            Item.GeoItem.GeoType = GeoType.Vector Or
            Item.GeoItem.GeoType = GeoType.Table
    End Function

    Private Function IsPostgreSQL(ByVal Item As FileItem) As Boolean
        Return Item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub Finisher(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim ef As New AlneRix.CYVOVOOutRun(True, eng.WorkFileLogName)
        Dim CompletionMessage As String = txtResult.Text
        Dim Message As String = ""

        ' Without GDAL no export is attempted; the dialog reports it and the wizard closes.
        If Not App.InputValidator.CheckGdalDll() Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = eng.cant_run_no_gdal
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
            Return
        End If

        ' здесь не проверяется lst2.Items.Count =0 
        Dim sss As String = String.Empty
        ' Each name is followed by a comma, so the items "a" and "b" give "a,b," and an empty list
        ' gives an empty string.
        For j As Integer = 0 To lst2.Items.Count - 1
            sss &= lst2.Items(j).ToString & ","
        Next

        ' A return of zero is the engine's success; any other value is a failed save.
        ' CompletionMessage starts as the output file name from txtResult.
        Dim iiRes As Integer = ef.ExportToGeoPackage(sss, CompletionMessage)
        If iiRes = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = eng.good_save
        Else
            ' On failure the stored result path is cleared before the dialog is shown.
            App.ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = eng.bad_save
        End If

        ' The dialog opens at the wizard's top-left corner with the wizard's owner, and because
        ' ShowDialog is modal, Close and Dispose run only after the user dismisses it.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Close()
        Me.Dispose()

        Return
    End Sub

    Private Sub ShutDown(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub
#End Region

#Region "Result File"

    Private Sub Changer0(sender As Object, e As EventArgs)
    End Sub

    ' ТРОГАТЬ не нужно. Если есть имя результирующего файла, то все ОК
    Private Sub Changer1(sender As Object, e As EventArgs)
        CheckFinish()
    End Sub

    Private Sub Changer2(sender As Object, e As EventArgs)
        CheckFinish()
    End Sub
    ''' <summary>
    ''' The empty-list check comes first, so with an empty list and a blank path the message is
    ''' "Input data list is empty".
    ''' </summary>
    Private Sub CheckFinish()
        ' if no File to edit, disable all   
        If lst2.Items.Count = 0 Then
            labMessage.Text = "Input data list is empty"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'выходная база
        Dim sResult As String = txtResult.Text
        ' Trim makes a path of spaces only count as blank.
        If Trim(sResult).Length = 0 Then
            labMessage.Text = eng.no_instruction
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

#End Region

#Region "Добавление файлов в список для обработки"
    ' Добавление элемента в список файлов для обработки
    Private Sub InputLayer(sender As Object, e As EventArgs) Handles cmdLayersToClip.Click
        Try

            ' The picker opens at the last remembered input location and lists only items that
            ' pass IsIMports.
            Dim OpenFileDialog As New ValbeLix
            Dim sLastInputDirectory = App.AppGlobals.Settings.inputDialogPath
            OpenFileDialog.SetPath(sLastInputDirectory)

            ' Function for Select any dataset from List
            OpenFileDialog.Filter = AddressOf IsIMports
            OpenFileDialog.MultiSelect = True

            OpenFileDialog.ShowDialog()

            Dim iCount As Integer = OpenFileDialog.SelectedItems.Count
            ' The dialog's GeoFileItem is read here and used only to remember the location for the
            ' next pick.
            Dim GeoItem As GeoFileItem = OpenFileDialog.GeoFileItem
            Dim rr As Integer
            Dim SelectedFile As String
            ' With nothing selected, the method exits before it changes the list, the remembered
            ' path or the Finish state.
            If iCount < 1 Then
                Exit Sub
            Else
                For ii As Integer = 0 To OpenFileDialog.SelectedItems.Count - 1
                    ' Each selected item's FullFeatureName is added without a duplicate check, so
                    ' picking the same layer twice gives two entries.
                    SelectedFile = OpenFileDialog.SelectedItems(ii).FullFeatureName
                    rr = lst2.Items.Add(SelectedFile)
                Next
            End If

            Dim strFile As String = GeoItem.FullFileName

            ' For a GeoPackage the package file's own full name is stored; for other types only
            ' its directory is stored.
            If GeoItem.FileType = GeoFileType.GeoPackage Then
                App.AppGlobals.Settings.inputDialogPath = GeoItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(GeoItem.FullFileName)
            End If

            CheckFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsTables(ByVal Item As FileItem) As Boolean
        Return Item.GeoItem.GeoType = GeoType.Table
    End Function
    ''' <summary>
    ''' cmd1, cmd3 and cmd4 are enabled together only while the non-empty list has a selection.
    ''' </summary>
    Private Sub Changer5(sender As Object, e As EventArgs) Handles lst2.SelectedIndexChanged
        If lst2.Items.Count > 0 Then
            If lst2.SelectedItems.Count > 0 Then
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
        CheckFinish()
    End Sub

    Private Sub Deleter(sender As Object, e As EventArgs) Handles cmd1.Click
        Dim ii As Integer
        ' The loop walks backward so a removal cannot shift an item that has not been checked yet;
        ' going forward, removing index 1 of three would move the old index 2 to 1 and skip it.
        For ii = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(ii) Then
                lst2.Items.RemoveAt(ii)
            End If
        Next
        CheckFinish()
    End Sub

    Private Sub MoveUp(sender As Object, e As EventArgs) Handles cmd3.Click
        ' Listbox remove item selected
        If lst2.SelectedIndex <= 0 Then Exit Sub
        Dim sss As String = lst2.SelectedItem.ToString
        Dim iii As Integer = lst2.SelectedIndex
        lst2.Items.RemoveAt(iii)
        ' The item goes back in as its ToString text, so after a move the entry is a string
        ' whatever its type was before.
        lst2.Items.Insert(iii - 1, sss)
        ' Reselecting the moved item lets repeated clicks keep moving it; it also raises
        ' SelectedIndexChanged, which runs Changer5 and so CheckFinish.
        lst2.SelectedIndex = iii - 1
    End Sub

    Private Sub MoveDown(sender As Object, e As EventArgs) Handles cmd4.Click
        ' Listbox remove item selected
        If lst2.SelectedIndex = lst2.Items.Count - 1 Then Exit Sub
        Dim sss As String = lst2.SelectedItem.ToString
        Dim iii As Integer = lst2.SelectedIndex
        lst2.Items.RemoveAt(iii)
        lst2.Items.Insert(iii + 1, sss)
        ' For example, the item at index 2 of five moves to index 3 and stays selected.
        lst2.SelectedIndex = iii + 1
    End Sub
#End Region

    Private Sub ResultSave(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            FileSaveDialog.Filter = eng.GeoPackage + " (*.gpkg)|*.gpkg"
            FileSaveDialog.Title = eng.export_db_path
            FileSaveDialog.FileName = ""
            ' A new file name is accepted, and an existing file can be chosen without an overwrite
            ' prompt.
            FileSaveDialog.CheckFileExists = False
            FileSaveDialog.OverwritePrompt = False

            ' Set up a FileOpenDialog to point to current project directory
            Dim sLastInputDirectory = App.AppGlobals.Settings.inputFilePath
            FileSaveDialog.InitialDirectory = sLastInputDirectory

            Dim result As DialogResult = FileSaveDialog.ShowDialog
            ' Cancel or an empty name clears txtResult, so the following CheckFinish disables
            ' Finish.
            If result = DialogResult.OK Then
                Dim ss As String = FileSaveDialog.FileName
                If (ss = String.Empty) = False Then
                    txtResult.Text = ss
                    ' The folder is stored in inputFilePath, apart from inputDialogPath, which the
                    ' layer picker uses.
                    App.AppGlobals.Settings.inputFilePath = Path.GetDirectoryName(ss)
                Else
                    txtResult.Text = String.Empty
                End If
            Else
                txtResult.Text = String.Empty
            End If

            CheckFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' On an error the output path is cleared.
            txtResult.Text = String.Empty
        End Try
    End Sub

End Class

''' <summary>
''' The texts this wizard reads from its string modules (eng, ns): each gives its own name, but
''' http_file, the scheme of the help page's address.
''' </summary>
Friend Module eng
    Friend Const http_file As String = "file://"
    Friend Const html As String = "html"
    Friend Const WorkFileLogName As String = "WorkFileLogName"
    Friend Const cant_run_no_gdal As String = "cant_run_no_gdal"
    Friend Const bad_save As String = "bad_save"
    Friend Const good_save As String = "good_save"
    Friend Const no_instruction As String = "no_instruction"
    Friend Const GeoPackage As String = "GeoPackage"
    Friend Const export_db_path As String = "export_db_path"
End Module

''' <summary>
''' Holds the help page path that is joined to the workspace directory when strURI is built.
''' </summary>
Friend Module ns
    Friend Const url_path_help_about As String = "url_path_help_about"
End Module
