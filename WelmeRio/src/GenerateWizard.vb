' Collects an input layer, a result path, a geometry type, an optional reference layer and several
' flags, then passes them to AlneRix.CYVOVOOutRun.Generate. The input layer comes either from the
' list that App.LayerService.LoadLayers returns or from a file dialog. The result path comes from
' a ValbeLix save dialog and then goes through App.LayerService.BuildResultPath. Each change to
' the input text, the result text or the type runs CheckEnabled, which decides whether Finish and
' Preview are enabled. The folders used in the dialogs are stored in App.AppGlobals.Settings so
' later uses of the wizard start there.
Imports GeoCore
Imports GeoCore.Tools

Public Class GenerateWizard
    ''' <summary>
    ''' Ends with a backslash, so help file names are appended to it directly.
    ''' </summary>
    Dim strHelpFilesLocation As String
    ''' <summary>
    ''' Passed to App.LayerService.LoadLayers when the input layer combo is filled.
    ''' </summary>
    Dim InputLayersList As List(Of GeoCore.GeoType)
    Dim RefLayersList As List(Of GeoCore.GeoType)

    Public Sub New()
        ' Built from the workspace directory's parent folder and must be set before the help page
        ' address is composed below.
        strHelpFilesLocation = App.AppContext.Workspace.Info.DirectoryPath + "\..\GeoWizards\help\"

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim strOutFileDialog As String
        ' The string-table entry is prefixed to the help file path, and the result is given to
        ' helpBrowser as its address.
        strOutFileDialog = App.StringTable.Lookup(26263) + strHelpFilesLocation + "CreateCoverageLayer_help.htm"
        helpBrowser.Navigate(strOutFileDialog)

        'each type
        cmbType.Items.Add("Polygon")
        ' cmbType_SelectedIndexChanged compares the item text with "Polyline", so renaming these
        ' items changes when chkClose is shown.
        Dim indix As Integer
        indix = cmbType.Items.Add("Polyline")
        Dim indix1 As Integer
        indix1 = cmbType.Items.Add("Multipoint")
        Dim indix2 As Integer
        indix2 = cmbType.Items.Add("GeoPlane")
        Dim indix3 As Integer
        indix3 = cmbType.Items.Add("Grid")

        ' Cleared here; CheckEnabled writes the first unmet requirement into it later.
        labMessage.Text = ""

        ' Runs after InitializeComponent because it adds items to cmbLay.
        LoadTableCmb()

    End Sub

    ''' <summary>
    ''' The VB Collection is indexed from 1, so the loop runs from 1 to Count. A Nothing or empty
    ''' result adds no items, and an exception is shown in a message box instead of stopping the
    ''' form from being built.
    ''' </summary>
    Private Sub LoadTableCmb()
        Dim InputLayers As New Collection
        Try
            InputLayers = App.LayerService.LoadLayers(InputLayersList)
            If Not (InputLayers Is Nothing) Then
                If InputLayers.Count > 0 Then
                    Dim i As Integer
                    For i = 1 To InputLayers.Count
                        Dim indx = cmbLay.Items.Add(InputLayers.Item(i))
                    Next
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The chosen file is appended and then selected at index Count - 1, which changes the text and
    ''' runs CheckEnabled. Choosing the same file twice adds a second entry. Cancelling clears the
    ''' text, so Finish and Preview are disabled.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdInputLayer.Click
        Try
            fileOpenDialog.Title = "Выберите слой"
            fileOpenDialog.Filter = "Shape files (*.shp)|*.shp|RasterFiles|*.bmp;*.jpg;*.gif;*.ecw"
            fileOpenDialog.FileName = ""
            fileOpenDialog.InitialDirectory = App.AppGlobals.Settings.inputFilePath
            Dim result As DialogResult = fileOpenDialog.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                Dim NewName As String
                NewName = fileOpenDialog.FileName
                Dim indx = cmbLay.Items.Add(NewName)
                Dim iz As Integer
                iz = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = iz

                ' The next use of this dialog opens in the chosen file's folder.
                App.AppGlobals.Settings.inputFilePath = System.IO.Path.GetDirectoryName(NewName)
            Else
                cmbLay.Text = String.Empty
            End If
            CheckEnabled()
        Catch exc As Exception
            Dim result As MsgBoxResult = MsgBox(exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts only polygon, polyline, point and raster items.
    ''' </summary>
    Private Function FilterGeoClass(ByVal file As FileItem) As Boolean
        Return file.GeoItem.GeoType = GeoType.Polygon Or
               file.GeoItem.GeoType = GeoType.Polyline Or
               file.GeoItem.GeoType = GeoType.Point Or
               file.GeoItem.GeoType = GeoType.Raster
    End Function

    ''' <summary>
    ''' Both comparisons test FileGDB, so the save dialog lists only file geodatabase items.
    ''' </summary>
    Private Function FilterGeoClassAndLayer(ByVal file As FileItem) As Boolean
        Return file.GeoItem.FileType = GeoFileType.FileGDB Or
            file.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    ''' <summary>
    ''' An input layer is required first. For a FileGDB target, the result is the feature name
    ''' inside the geodatabase and the geodatabase itself is remembered. For any other target, the
    ''' result is the file path and its folder is remembered. Cancelling or failing validation
    ''' leaves the name empty, and the empty name still passes through BuildResultPath.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox("Укажите входной слой", , "Внимание")
                Exit Sub
            End If
            Dim StrResultName As String
            Dim GetPath As String
            Dim boolPath As Boolean
            Dim boolNoFile As Boolean
            Dim geofileItem As GeoFileItem
            Dim oFileDialog As New ValbeLix
            Dim p As String = App.AppGlobals.Settings.outputDialogPath
            oFileDialog.SetPath(p)
            oFileDialog.Filter = New System.Predicate(Of FileItem)(AddressOf FilterGeoClassAndLayer)
            geofileItem = oFileDialog.Save()
            If Not geofileItem Is Nothing Then
                If geofileItem.FileType = GeoFileType.FileGDB Then
                    StrResultName = geofileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geofileItem.FullFileName
                Else
                    StrResultName = geofileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geofileItem.FullFileName)
                End If

                ' The layer check runs only when IsValidPath returns True.
                boolNoFile = App.PathValidator.IsValidPath(StrResultName, App.StringTable.Lookup(1586))
                If boolNoFile Then
                    'check path exists
                    boolPath = App.LayerService.IsLayerFileValid(StrResultName)
                    If boolPath = False Then
                        MsgBox("Такого пути не существует:" + StrResultName)
                        StrResultName = String.Empty
                    End If
                End If
            Else
                StrResultName = String.Empty
            End If

            GetPath = App.LayerService.BuildResultPath(StrResultName)
            txtResult.Text = GetPath
            CheckEnabled()
        Catch exp As Exception
            MsgBox(exp.Message)
            ' An exception clears the result, which disables Finish through txtResult_TextChanged.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' The control values are passed in this order: input, result, type, attributes, Z, M,
    ''' reference layer, close flag. chkClose.Checked is sent even when the box is hidden for other
    ''' types. A return value of 0 counts as success. Any other value clears ResultStore.ResultPath.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim gen As AlneRix.CYVOVOOutRun
        gen = New AlneRix.CYVOVOOutRun(True, "CreateLayers")
        Dim g1 As String = cmbLay.Text
        Dim g2 As String = txtResult.Text
        Dim g3 As String = ""
        Dim g4 As String = cmbType.Text
        Dim g5 As Boolean = chkAtt.Checked
        Dim g6 As Boolean = chkZ.Checked
        Dim g7 As Boolean = chkM.Checked
        Dim g10 As Boolean = chkClose.Checked
        Dim g8 As String = cmbRefLay.Text
        Dim ret As Integer = gen.Generate(g1, g2, g4, g5, g6, g7, g8, g10)
        If ret = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Создание завершено успешно!"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "При домоделировании в операциях возникли ошибки."
        End If
        ' Places the result dialog at the wizard's own position with the same owner and shows it
        ' modally before this form closes and disposes itself.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        Dim dlgres = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A path typed by hand is rechecked in the same way as a chosen one.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckEnabled()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckEnabled()
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first one that fails, so labMessage holds one
    ''' message at a time. Preview is enabled as soon as the input text is an existing file, even
    ''' before a result is set. For example, an existing input with an empty result enables Preview,
    ''' keeps Finish disabled and shows the result prompt. Input text that is not the path of an
    ''' existing file disables both buttons.
    ''' </summary>
    Private Sub CheckEnabled()

        Dim strTemp As String
        strTemp = cmbLay.Text
        If Trim(strTemp).Length = 0 Then
            labMessage.Text = "Укажите входной слой"
            cmdFinish.Enabled = False
            cmdPreview.Enabled = False
            Exit Sub
        Else
            If System.IO.File.Exists(strTemp) = False Then
                labMessage.Text = "Не существует входного слоя"
                cmdFinish.Enabled = False
                cmdPreview.Enabled = False
                Exit Sub
            End If
            cmdPreview.Enabled = True
        End If

        strTemp = txtResult.Text
        If Trim(strTemp).Length = 0 Then
            labMessage.Text = "Укажите результирующий слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        strTemp = cmbType.Text
        If Trim(strTemp).Length = 0 Then
            labMessage.Text = "Укажите тип GeoClass-слоев"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Uses inputDialogPath, not the inputFilePath used by cmdInputLayer, so the two dialogs
    ''' remember different folders. A Nothing selection leaves the combo and the settings unchanged.
    ''' The added entry is always FullFeatureName, while the remembered folder depends on whether
    ''' the item is a FileGDB.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim StrResultName As String
            Dim geofileItem As GeoFileItem

            Dim oFileDialog = New ValbeLix
            Dim p As String = App.AppGlobals.Settings.inputDialogPath
            oFileDialog.SetPath(p)
            oFileDialog.Filter = New System.Predicate(Of FileItem)(AddressOf FilterGeoClass1)
            Dim dres = oFileDialog.ShowDialog()
            geofileItem = oFileDialog.GeoFileItem

            If geofileItem Is Nothing Then Exit Sub
            StrResultName = geofileItem.FullFeatureName
            ' SavePath
            If geofileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geofileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geofileItem.FullFileName)
            End If

            Dim indx = cmbRefLay.Items.Add(StrResultName)
            Dim iz As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = iz

            CheckEnabled()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Has the same conditions as FilterGeoClass and serves as the filter for the reference layer
    ''' dialog.
    ''' </summary>
    Private Function FilterGeoClass1(ByVal file As FileItem) As Boolean
        Return file.GeoItem.GeoType = GeoType.Polygon Or
               file.GeoItem.GeoType = GeoType.Polyline Or
               file.GeoItem.GeoType = GeoType.Point Or
               file.GeoItem.GeoType = GeoType.Raster

    End Function

    ''' <summary>
    ''' chkClose is shown only for Polyline.
    ''' </summary>
    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
               Handles cmbType.SelectedIndexChanged
        If cmbType.Text = "Polyline" Then
            chkClose.Visible = True
        Else
            chkClose.Visible = False
        End If
        CheckEnabled()
    End Sub

    Private Function GetContent(ByVal strName As String) As String
        Dim strContent As String = String.Empty

        Try
            Dim reader As System.IO.TextReader
            Const nllines As Integer = 25
            Dim Str1 As String


            If Not App.AppContext.Computer.FileSystem.FileExists(strName) Then
                MsgBox("Не обнаружен текстовый файл")
                GetContent = ""
            Else
                reader = New System.IO.StreamReader(strName)
                Using reader
                Str1 = reader.ReadLine()

                If Len(Str1) = 0 Then
                    While Len(Str1) = 0 And Not Str1 Is Nothing
                        Str1 = reader.ReadLine()

                        If Str1 Is Nothing Then
                            MsgBox("Файл состоит из пустых строк!")
                            GetContent = ""
                        End If
                    End While
                End If

                For i As Integer = 0 To nllines
                    strContent = strContent & Str1 & vbCrLf

                    If Str1 Is Nothing Then
                        Exit For
                    End If
                    Str1 = reader.ReadLine()
                Next i
                End Using

            End If
            ' This assignment replaces the earlier empty ones. A file of only empty lines
            ' therefore shows its message and returns a single line break, and a missing file
            ' returns an empty string.
            GetContent = strContent
        Catch
            ' Any read error returns an empty string without a message.
            GetContent = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reachable only when CheckEnabled has found that the input file exists; the file's first
    ''' lines are shown as plain text in a modal window.
    ''' </summary>
    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Dim previewForm As New App.PreviewForm

        Dim result As String
        result = GetContent(cmbLay.Text)
        previewForm.txtPreview.Text = result

        previewForm.ShowDialog()
    End Sub

End Class
