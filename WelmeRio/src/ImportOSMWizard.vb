' Wizard form that gathers an input file, an output path and a shape choice, then runs the OSM
' import through ImportFromOSM. The constructor opens the help page, fills the shape list and
' preloads the input combo from the layer service. The two browse buttons write into cmbLay and
' txtResult. Each change to either box re-runs Test, which enables the Finish button only when the
' input file exists and an output path is set. Chosen folders are kept in App.AppGlobals.Settings
' so the next dialog opens in the same place.
Imports GeoCore, GeoCore.Tools
''' <summary>
''' OSM в шейп и обратно
''' </summary>
Public Class ImportOSMWizard
#Region "Инициализация формы"
    ''' <summary>
    ''' Field initializers run inside New after MyBase.New, so this value is ready when the
    ''' constructor builds the help file path.
    ''' </summary>
    Dim helpFolderPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Private inputGeoTypes As List(Of GeoType)
    Private outputGeoTypes As List(Of GeoType)
    ''' <summary>    ''' Конструктор    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' The help URL is three string-table pieces joined around the workspace help folder.
        Dim helpFile As String = App.StringTable.Lookup(26263) & helpFolderPath & App.StringTable.Lookup(64449)
        helpBrowser.Navigate(helpFile)
        cmbShape.Items.Add(App.StringTable.Lookup(10046))
        cmbShape.Items.Add(App.StringTable.Lookup(9993))
        cmbShape.Items.Add(App.StringTable.Lookup(10008))
        cmbShape.Items.Add(App.StringTable.Lookup(8148))
        ' The fourth shape entry is the default, and cmbShape.Text is passed unchanged to the
        ' import.
        cmbShape.Text = App.StringTable.Lookup(8148)
        labMessage.Text = ""
        ' Must follow InitializeComponent, because it writes into cmbLay.
        FillInputLayer()
    End Sub
#End Region
    ''' <summary>
    ''' Заполняем комбо
    ''' </summary>
    Private Sub FillInputLayer()
        Dim collectionAv As Collection = New Collection
        ' Any failure is shown in a message box, and the dialog still opens with whatever items
        ' were loaded up to that point.
        Try
            ' A VB Collection is 1-based, which is why the loop below runs from 1 to Count.
            collectionAv = App.LayerService.LoadLayers(inputGeoTypes)
            If collectionAv IsNot Nothing Then
                If collectionAv.Count > 0 Then
                    Dim i As Integer
                    For i = 1 To collectionAv.Count
                        cmbLay.Items.Add(collectionAv(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Выбор входного слоя
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            fileOpenDialog.Title = App.StringTable.Lookup(64337)
            fileOpenDialog.Filter = App.StringTable.Lookup(64378)
            fileOpenDialog.FileName = "" 'Имя файла
            fileOpenDialog.InitialDirectory = App.AppGlobals.Settings.inputFilePath
            ' The chosen file is appended and selected, and selecting it raises TextChanged, which
            ' runs Test. Its folder is saved as the next starting directory.
            If fileOpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Select Case fileOpenDialog.Filter
                    Case Else
                        Dim inputFileName As String = fileOpenDialog.FileName
                        cmbLay.Items.Add(inputFileName)
                        Dim ind1 As Integer = cmbLay.Items.Count - 1
                        cmbLay.SelectedIndex = ind1
                        App.AppGlobals.Settings.inputFilePath = IO.Path.GetDirectoryName(inputFileName)
                End Select
            Else
                ' Cancelling clears the input, so Test will disable Finish.
                cmbLay.Text = String.Empty
            End If
            Test()
        Catch ex As Exception : MsgBox(ex.Message) : End Try
    End Sub
    ''' <summary>
    ''' Тип входного файла
    ''' </summary>
    Private Function avTypes(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        ' True for polygon, polyline, point and multipoint items. Or is not short-circuiting, so
        ' all four comparisons are evaluated.
        Return fi.GeoItem.GeoType = GeoType.Polygon Or _
               fi.GeoItem.GeoType = GeoType.Polyline Or _
               fi.GeoItem.GeoType = GeoType.Point Or _
               fi.GeoItem.GeoType = GeoType.Multipoint
    End Function
    ''' <summary>
    ''' Выходной файл шейп или OSM xml
    ''' </summary>
    Private Function IsTypeOutputFilter(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoFileType.Shapefile Or _
                fi.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131)) : Return
            End If
            ' Starts at the last saved output location, and IsTypeOutputFilter limits the
            ' selectable items. Save returns Nothing when no item was picked.
            Dim efd As ValbeLix = New ValbeLix
            Dim currOpen As String = App.AppGlobals.Settings.outputDialogPath
            efd.SetPath(currOpen)
            efd.Filter = AddressOf Me.IsTypeOutputFilter
            Dim fioutput As GeoCore.GeoFileItem = efd.Save
            Dim namewithext As String
            If Not fioutput Is Nothing Then
                ' For a shapefile the feature name becomes the output and the full file name is
                ' remembered. For other types the file name is the output and only its folder is
                ' remembered.
                If fioutput.FileType = GeoFileType.Shapefile Then
                    namewithext = fioutput.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = fioutput.FullFileName
                Else
                    namewithext = fioutput.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fioutput.FullFileName)
                End If
                ' Only a path that passes validation is checked as a layer file. A false result
                ' shows a message and blanks the name.
                Dim isCreate As Boolean = App.PathValidator.IsValidPath(namewithext, App.StringTable.Lookup(1586))
                If isCreate Then
                    Dim isDelete As Boolean = App.LayerService.IsLayerFileValid(namewithext)
                    If isDelete = False Then
                        MsgBox(App.StringTable.Lookup(45431) & namewithext) : namewithext = String.Empty
                    End If
                End If
            Else
                namewithext = String.Empty
            End If
            ' This runs even when namewithext is empty, for example after the save dialog is
            ' cancelled. Whatever it returns goes into txtResult.
            Dim outputNew As String = App.LayerService.BuildResultPath(namewithext)
            txtResult.Text = outputNew
            Test()
        Catch ex As Exception
            ' Clearing txtResult raises TextChanged, so Test disables Finish.
            MsgBox(ex.Message) : txtResult.Text = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Выполняем процесс
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim etgObj As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inpFile As String = cmbLay.Text
        Dim outTabDir As String = ""
        Dim outputFile As String = txtResult.Text
        Dim shape As String = cmbShape.Text
        ' Zero shows the success text. Any other value clears App.ResultStore.ResultPath and shows
        ' the failure text.
        Dim res As Integer = etgObj.ImportFromOSM(inpFile, outputFile, shape)
        If res = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = "" : App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The shared result dialog opens at this wizard's top-left corner under the same owner,
        ' and it is modal.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim dlgres As Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        ' Runs after the result dialog is dismissed, whatever its result, so the wizard does a
        ' single import per opening.
        Me.Close() : Me.Dispose()
    End Sub
    ''' <summary>
    ''' Закрываем форму
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Typing a path by hand revalidates it in the same way as picking one.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        Test()
    End Sub
    ''' <summary>
    ''' Тестируем начать импорт из OSM
    ''' </summary>
    Private Sub Test()
        ' The checks run in order, and the first failure sets its message and exits. Example: an
        ' existing input file with a blank output box passes the first two checks, then fails the
        ' third, and Finish stays disabled.
        Dim inpFileW As String = cmbLay.Text
        If Trim(inpFileW).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(63947) : cmdFinish.Enabled = False : Exit Sub
        End If
        ' File.Exists returns False for a directory or a missing path.
        If Not IO.File.Exists(inpFileW) Then
            labMessage.Text = App.StringTable.Lookup(64026) : cmdFinish.Enabled = False : Exit Sub
        End If
        Dim outputFile As String = txtResult.Text
        If Trim(outputFile).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796) : cmdFinish.Enabled = False : Exit Sub
        End If
        ' Reached only when all three checks pass.
        labMessage.Text = "" : cmdFinish.Enabled = True
    End Sub
    ''' <summary>
    ''' Output edits, including those made by cmdResult_Click, trigger revalidation.
    ''' </summary>
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Test()
    End Sub
End Class
