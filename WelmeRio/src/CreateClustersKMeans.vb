' Collects a point layer, a result path, a second output path and a positive integer tolerance,
' then runs k-means point clustering through outRun.ClusterPointsKMeans. The constructor fills the
' layer combo with point layers from LayerService. The browse buttons open ValbeLix dialogs and
' store the last folder used in the settings. Each text change on the layer, result or tolerance
' field calls checkOk, which enables Finish only after every check passes. Finish re-checks the
' layer, runs the tool, records the result path on success, shows the shared ResultDialog over
' this form, and then closes and disposes it.
Imports GeoCore

Public Class CreateClustersKMeans
    Dim strHelpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Dim inputGeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        Dim currentHelpFile As String = "file://" & strHelpFileName & App.StringTable.Lookup(49149)
        helpBrowser.Navigate(currentHelpFile)
        ' This list must be built before fillCmbLay runs below, because fillCmbLay passes it to
        ' LoadLayers; it holds only Point, so only point layers are listed.
        inputGeoTypes = New List(Of GeoCore.GeoType)
        inputGeoTypes.Add(GeoType.Point)
        labMessage.Text = ""

        fillCmbLay()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

    End Sub

    ''' <summary>
    ''' Lets the user pick a point layer from disk, then appends it to the combo and selects it. For
    ''' a FileGDB the database path itself is remembered as the next start folder; for any other
    ''' file type its containing directory is remembered.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim strLayer As String
            Dim getPointLayer As GeoFileItem
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim dlgOpenInputLayerPath As String = App.AppGlobals.Settings.inputDialogPath

            dialog.SetPath(dlgOpenInputLayerPath)
            dialog.Filter = AddressOf PointFilter
            dialog.ShowDialog()
            getPointLayer = dialog.GeoFileItem
            ' A cancelled dialog gives Nothing, so the combo and the remembered folder stay
            ' unchanged.
            If getPointLayer Is Nothing Then Return
            strLayer = getPointLayer.FullFeatureName
            If getPointLayer.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = getPointLayer.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(getPointLayer.FullFileName)
            End If

            ' Picking the same layer twice adds a second, identical entry; selecting the new entry
            ' changes Text, which also fires cmbLay_TextChanged.
            cmbLay.Items.Add(strLayer)
            Dim idxLayer As Integer
            idxLayer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idxLayer

            checkOk()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Input dialog filter: only items whose geometry is Point are offered.
    ''' </summary>
    Private Function PointFilter(FileItem As GeoCore.Tools.FileItem) As Boolean
        Dim geoItem As GeoCore.GeoFileItem = FileItem.GeoItem

        Return geoItem.GeoType = GeoType.Point

    End Function
    ''' <summary>
    ''' Output dialog filter: only file geodatabases and shapefiles are offered as save targets.
    ''' </summary>
    Private Function FileFilter(FileItem As GeoCore.Tools.FileItem) As Boolean
        Dim geoItem As GeoCore.GeoFileItem = FileItem.GeoItem
        Return geoItem.FileType = GeoFileType.FileGDB Or geoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Chooses the clustering result path, which needs an input layer first. The composed path is
    ''' checked by IsValidPath and, if that passes, by IsLayerFileValid. A rejected or cancelled
    ''' choice becomes an empty string, which is still passed through BuildResultPath into
    ''' txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try

            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            'вызов сохранения файла и проверка сохранения файла
            Dim filePath As String
            Dim file_is_save As Boolean
            Dim exist_file_is_save As Boolean

            '______________________________________
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim dlgDefPath As String = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(dlgDefPath)
            dialog.Filter = AddressOf FileFilter
            Dim geoItem As GeoCore.GeoFileItem = dialog.Save()
            If geoItem IsNot Nothing Then
                If geoItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase target is passed on as "container\layer", while a file target is
                    ' passed as its full path.
                    filePath = geoItem.FullFileName & App.AppGlobals.LayerSign & geoItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    filePath = geoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If
                ' IsLayerFileValid is consulted only when IsValidPath accepts the path; a path
                ' that IsValidPath refuses goes on to BuildResultPath unchanged.
                exist_file_is_save = App.PathValidator.IsValidPath(filePath, App.StringTable.Lookup(1586))
                If exist_file_is_save Then
                    file_is_save = App.LayerService.IsLayerFileValid(filePath)
                    If file_is_save = False Then
                        MsgBox(App.StringTable.Lookup(45431) & filePath, MsgBoxStyle.OkOnly)
                        filePath = String.Empty
                    End If
                End If
            Else
                filePath = String.Empty
            End If
            Dim outputFilePath As String = App.LayerService.BuildResultPath(filePath)
            ' Setting the text also fires txtResult_TextChanged, so checkOk runs again on the new
            ' value.
            txtResult.Text = outputFilePath
            checkOk()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the field makes the result-empty check in checkOk fail, so Finish ends up
            ' disabled.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' CheckLayerSelection fills errReadProj with its message when the layer is refused. In that
    ''' case the message is shown and the form closes without running the tool.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inputLayer As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        Dim outputUnrelatedPointsFileName As String = txtLinkResult.Text
        Dim errReadProj As String = ""
        Dim ok As Boolean = App.InputValidator.CheckLayerSelection(inputLayer, errReadProj, "")
        If Not ok Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errReadProj
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            ' The dialog takes this form's owner and position because this form is closed and
            ' disposed right after it returns.
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim resMBO As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
        Else
            ' The text is converted to Integer implicitly; checkOk allows Finish only for a
            ' positive integer, e.g. "25" gives a radius of 25.
            Dim correlateRadius As Integer = txtTolerance.Text
            ' txtLinkResult may be empty here, since checkOk never looks at it.
            Dim ret As Integer = outRun.ClusterPointsKMeans(inputLayer, outputLayer, correlateRadius, outputUnrelatedPointsFileName)
            ' A return of 0 counts as success and the output path is stored in ResultStore; any
            ' other value clears ResultPath and shows the failure text.
            If ret = 0 Then
                App.ResultStore.SaveResultPath(outputLayer)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If

            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim resMBO As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If
    End Sub


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkOk()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkOk()
    End Sub

    ''' <summary>
    ''' Decides whether Finish is enabled. Checks run in this order: layer text not blank, layer
    ''' path accepted by IsValidPath, result text not blank, tolerance a positive integer. The first
    ''' failure shows its own message, disables Finish and stops. Only when all checks pass is the
    ''' message cleared and Finish enabled.
    ''' </summary>
    Private Sub checkOk()
        Dim Value1 As String = cmbLay.Text
        Dim trimText1 As String = Trim(Value1)

        'проверка на пустоту
        If trimText1.Length = 0 Then

            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim Value2 As String = txtResult.Text
        Dim filePath As String = Value1
        ' The layer text in Value1, not the result text, is what gets tested here.
        If Not App.PathValidator.IsValidPath(filePath, App.StringTable.Lookup(1586)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim trimText2 As String = Trim(Value2)

        If trimText2.Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim Value3 As String = txtTolerance.Text
        Dim trimText3 As String = Trim(Value3)
        Dim dvalue3 As Double
        Dim ivalue3 As Integer

        ' TryParse rejects blanks and decimals such as "2.5", so they fail. "-3" and "0" parse but
        ' are stopped by the <= 0 test. "12" passes.
        If Integer.TryParse(trimText3, ivalue3) Then
            dvalue3 = ivalue3
            If dvalue3 <= 0 Then
                labMessage.Text = App.StringTable.Lookup(49046)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(49046)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub Checkga(sender As System.Object, e As System.EventArgs)


    End Sub

    Private Sub txtLinkResult_TextChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged

        checkOk()
    End Sub

    ''' <summary>
    ''' Loads layers of the types in inputGeoTypes into the combo. Nothing or an empty collection
    ''' leaves the combo as it was, and any exception is shown in a message box.
    ''' </summary>
    Private Sub fillCmbLay()
        Dim geolayers As New Collection
        Try
            'Выбираем слои
            geolayers = App.LayerService.LoadLayers(inputGeoTypes)

            If geolayers Is Nothing Then Exit Sub

            If geolayers.Count > 0 Then
                ' VB Collection indexes start at 1, so the loop runs 1 To Count.
                For i As Integer = 1 To geolayers.Count

                    cmbLay.Items.Add(geolayers(i))

                Next i
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as cmdResult_Click, but it fills txtLinkResult, whose value is passed to
    ''' ClusterPointsKMeans as its last argument. txtLinkResult_TextChanged has no Handles clause,
    ''' so the explicit checkOk below is what refreshes the Finish state.
    ''' </summary>
    Private Sub cmdOutLink_Click(sender As Object, e As EventArgs) Handles cmdOutLink.Click
        Try

            If cmbLay.Text = String.Empty Then
                Dim res1 = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            'вызов сохранения файла и проверка сохранения файла
            Dim filePath As String
            Dim file_is_save As Boolean
            Dim exist_file_is_save As Boolean

            '______________________________________
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim dlgDefPath As String = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(dlgDefPath)
            dialog.Filter = AddressOf FileFilter
            Dim geoItem As GeoCore.GeoFileItem = dialog.Save()
            If geoItem IsNot Nothing Then
                If geoItem.FileType = GeoFileType.FileGDB Then
                    filePath = geoItem.FullFileName & App.AppGlobals.LayerSign & geoItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    filePath = geoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
                End If
                exist_file_is_save = App.PathValidator.IsValidPath(filePath, App.StringTable.Lookup(1586))
                If exist_file_is_save Then
                    file_is_save = App.LayerService.IsLayerFileValid(filePath)
                    If file_is_save = False Then
                        Dim res1 = MsgBox(App.StringTable.Lookup(45431) & filePath, MsgBoxStyle.OkOnly)
                        filePath = String.Empty
                    End If
                End If
            Else
                filePath = String.Empty
            End If

            Dim outputFilePath As String = App.LayerService.BuildResultPath(filePath)
            txtLinkResult.Text = outputFilePath
            checkOk()
        Catch ex As Exception
            Dim res1 = MsgBox(ex.Message)
            ' On an exception this field is cleared; checkOk does not depend on it, so Finish
            ' stays as it was.
            txtLinkResult.Text = String.Empty
        End Try

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        ' Ввод в  txtTolerance только числа с точкой
        Dim textbox As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        ' FilterKeyChar's result becomes e.Handled, and a True value drops the key before it
        ' reaches the textbox.
        e.Handled = App.NativeMethods.FilterKeyChar(textbox, keyChar, False)
    End Sub

    Private Sub txtLayerCode_TextChanged(sender As Object, e As EventArgs)
        checkOk()
    End Sub

    Private Sub txtLayerName_TextChanged(sender As Object, e As EventArgs)
        checkOk()
    End Sub

End Class
