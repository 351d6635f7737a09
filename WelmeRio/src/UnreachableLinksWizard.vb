' Runs a wizard form that collects a link network file, a point reference layer, an optional point
' barrier layer with a direction, a numeric tolerance and a result path, then passes them to
' CYVOVOOutRun.IdentifyUnreachableLinks. The constructor loads the help page and fills both layer
' combos from LayerService. Every input change goes through checkAnalysisData, which is the only
' place that enables or disables the Finish button. The network must be chosen before the layer
' pickers open. The picker and save buttons record the last used folder in AppGlobals.Settings so
' the next dialog opens there.
Imports App
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix

Public Class UnreachableLinksWizard
#Region "Creating Wizard"

    ''' <summary>
    ''' The field initializer runs before the constructor body, so the workspace-relative help path
    ''' is ready when the constructor builds the browser address from it.
    ''' </summary>
    Dim helpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers when the reference combo is filled.
    ''' </summary>
    Private lRefGeoType As List(Of GeoType)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers when the barrier combo is filled.
    ''' </summary>
    Private lBarrierGeoType As List(Of GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows.
        InitializeComponent()

        ' Добавьте все инициализаторы после вызова InitializeComponent().
        Dim strFileLocation As String
        ' The help address is the workspace help path wrapped between two looked-up strings.
        strFileLocation = StringTable.Lookup(26263) & helpFileName & StringTable.Lookup(86128)

        helpBrowser.Navigate(strFileLocation)

        ' Создаем список для фильтрации по типу слоя 
        lRefGeoType = New List(Of GeoType)
        ' Both lists admit only point layers (the engine reads points and point barriers), the same rule the file picker filter applies.
        lRefGeoType.Add(GeoType.Point)

        lBarrierGeoType = New List(Of GeoType)
        lBarrierGeoType.Add(GeoType.Point)


        ' Cleared before the combos are filled, so no validation message shows until the user
        ' edits an input.
        labMessage.Text = ""

        fillRefLayers()
        fillBarrierLayer()
    End Sub

#End Region

#Region "Controls"

    ''' <summary>
    ''' Although named for a group network, this handles cmdInputLayer and adds a picked point layer
    ''' to the reference combo.
    ''' </summary>
    Private Sub cmdGetGroupNet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        '
        'показываем через диалог entityDialog
        '
        If txtInputNetwork.Text = String.Empty Then
            ' The network must be chosen first, so layer picking is refused while the network box
            ' is empty.
            MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If
        Try
            Dim fileName As String
            Dim fobj As GeoFileItem
            '
            Dim fileDialog = New ValbeLix
            Dim p = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(p)
            '
            Dim entityFilter As Predicate(Of GeoCore.Tools.FileItem) = AddressOf filterEntDialogByGeoType

            fileDialog.Filter = entityFilter
            Dim res = fileDialog.ShowDialog()
            '
            fobj = fileDialog.GeoFileItem
            ' Cancelling the dialog leaves GeoFileItem as Nothing, and the combo and settings stay
            ' unchanged.
            If fobj Is Nothing Then Exit Sub

            fileName = fobj.FullFeatureName
            ' For MapInfo items the whole file path is stored as the next starting path; for other
            ' types only its folder is stored.
            If fobj.FileType = GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = fobj.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fobj.FullFileName)
            End If
            '
            cmbLay.Items.Add(fileName)
            Dim npos As Integer = cmbLay.Items.Count - 1
            ' Selecting the new item raises TextChanged and a validation only when the text
            ' actually changes; the explicit call below also covers re-adding a name that was
            ' already selected.
            cmbLay.SelectedIndex = npos
            checkAnalysisData()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    '
    Private Function filterEntDialogByGeoType(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        ' Shows only items whose geometry is a point, so reference and barrier pickers both offer
        ' point layers only.
        filterEntDialogByGeoType = (fi.GeoItem.GeoType = GeoType.Point)
    End Function
    '
    Private Function filterEntDialogByFileType(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        ' Used by the save dialog, it accepts items whose file type is MapInfo.
        filterEntDialogByFileType = (fi.GeoItem.FileType = GeoFileType.MapInfo) Or (fi.GeoItem.FileType = GeoFileType.MapInfo)
    End Function

    '
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' Both a network and a reference layer are required before a result location can be
            ' chosen.
            If txtInputNetwork.Text = String.Empty Or cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(84559), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim resultFileName As String
            Dim IsFileExist As Boolean
            Dim IsFileRemoved As Boolean
            Dim fileDialog = New ValbeLix

            Dim p = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(p)
            '
            Dim entityFilter As Predicate(Of GeoCore.Tools.FileItem) = AddressOf filterEntDialogByFileType
            fileDialog.Filter = entityFilter
            '
            Dim fileTranspRoutes = fileDialog.Save
            If Not fileTranspRoutes Is Nothing Then
                '
                If fileTranspRoutes.FileType = GeoFileType.MapInfo Then
                    ' A MapInfo result is addressed as the file path, a looked-up separator and
                    ' the layer name; other types use the plain file path.
                    resultFileName = fileTranspRoutes.FullFileName & StringTable.Lookup(5310) & fileTranspRoutes.LayerName
                    AppGlobals.Settings.outputDialogPath = fileTranspRoutes.FullFileName
                Else
                    resultFileName = fileTranspRoutes.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileTranspRoutes.FullFileName)
                End If
                '
                IsFileExist = PathValidator.IsValidPath(resultFileName, StringTable.Lookup(1586))
                '
                If IsFileExist Then
                    '
                    IsFileRemoved = LayerService.IsLayerFileValid(resultFileName)
                    If IsFileRemoved = False Then
                        MsgBox(StringTable.Lookup(45431) & resultFileName)
                        resultFileName = String.Empty
                    End If
                End If
            Else
                resultFileName = String.Empty
            End If
            '
            Dim resultName = LayerService.BuildResultPath(resultFileName)
            txtResult.Text = resultName
            '
            checkAnalysisData()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' On any error the result box is emptied so a partial path is not passed to the run.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim ets As CYVOVOOutRun
        ets = New CYVOVOOutRun(True, StringTable.Lookup(23134))
        '
        Dim refLayer As String
        Dim linksNet As String
        Dim linksResult As String
        Dim additionalLength As Double
        '
        refLayer = cmbLay.Text
        linksNet = txtInputNetwork.Text
        linksResult = txtResult.Text

        ' The text is trimmed before parsing, so " 12.5 " gives 12.5; non-numeric text leaves the
        ' length at 0, though checkAnalysisData keeps Finish disabled in that case.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            additionalLength = CDbl(Trim(txtTolerance.Text))
        End If
        '
        Dim Res As Integer = ets.IdentifyUnreachableLinks(linksNet, refLayer, linksResult, additionalLength, cmbBarrier.Text, cmbBarrierDirection.Text)
        ' A return of zero selects one result message; any other value also clears
        ' ResultStore.ResultPath before showing another message.
        If Res = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The shared result dialog is opened modally at the wizard's top-left corner and owned by
        ' the wizard's owner, then the wizard closes and disposes itself once it returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        '
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    '
    Private Sub cmblay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    '
    Private Sub cmblay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkAnalysisData()
    End Sub
    Private Sub txtInputNetwork_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInputNetwork.TextChanged
        checkAnalysisData()
    End Sub
    '
    Private Sub checkAnalysisData()
        ' Checks run in a fixed order and the first failure sets its message, disables Finish and
        ' exits; Finish is enabled only when every check passes.
        Dim strNetworkName = Trim(txtInputNetwork.Text)
        If strNetworkName.Length = 0 Then
            labMessage.Text = StringTable.Lookup(80636)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim strRefLayerName = cmbLay.Text
        If Trim(strRefLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(84632)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The reference layer name must also pass the path validator, not merely be non-blank.
        If Not PathValidator.IsValidPath(strRefLayerName, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            labMessage.Text = StringTable.Lookup(82371)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The barrier is optional, so its path is validated only when the combo has text.
        If cmbBarrier.Text <> "" Then
            If Not PathValidator.IsValidPath(cmbBarrier.Text, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(80681)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Errors are shown in a message box, and the combo may end up empty or partly filled.
    ''' </summary>
    Private Sub fillRefLayers()
        '
        Dim layers = New Collection
        ' Errors are shown in a message box, and the combo may stay empty or partly filled.
        Try
            '
            ' Читаем слои entity и заполняем списки
            '
            layers = LayerService.LoadLayers(lRefGeoType)

            If layers Is Nothing Then
                Exit Sub
            End If

            If layers.Count <= 0 Then Exit Sub

            Dim i As Integer = 0
            ' The VB Collection is 1-based, so items run from 1 to Count.
            For i = 1 To layers.Count
                cmbLay.Items.Add(layers(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    '
    Private Sub fillBarrierLayer()

        ' Unlike the reference loader, any error here is ignored silently and the barrier combo
        ' keeps whatever was added before the failure.
        Try
            '
            ' Читаем слои entity и заполняем списки
            '
            Dim layers = New Collection
            '
            layers = LayerService.LoadLayers(lBarrierGeoType)

            If layers Is Nothing Then
                Exit Sub
            End If

            If layers.Count <= 0 Then
                Exit Sub
            End If

            Dim i As Integer = 0
            For i = 1 To layers.Count

                cmbBarrier.Items.Add(layers(i))
            Next

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    '
    ' процедура открытия диалога выбора сети
    '
    Private Sub cmdSelectNet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim name As String
            Dim p = AppGlobals.Settings.inputDialogPath

            ' The dialog opens in the last saved input folder and only accepts existing files and
            ' paths.
            Dim dlg As New OpenFileDialog With
                {
                    .CheckFileExists = True,
                    .CheckPathExists = True,
                    .Filter = StringTable.Lookup(80821),
                    .DefaultExt = StringTable.Lookup(80880),
                    .FilterIndex = 0,
                    .InitialDirectory = p,
                    .Title = StringTable.Lookup(80887)
                }

            Dim ret = dlg.ShowDialog
            If ret = DialogResult.OK Then
                name = dlg.FileName
                ' Only the folder is saved here, unlike the MapInfo branch of the layer pickers,
                ' which saves the full file path.
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(dlg.FileName)
            Else
                ' Cancelling clears the network box, which raises TextChanged and so disables
                ' Finish through checkAnalysisData.
                name = String.Empty
            End If

            txtInputNetwork.Text = name
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        checkAnalysisData()
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txt As TextBox
        txt = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        ' FilterKeyChar's result becomes Handled, so a True return suppresses the typed character
        ' in the tolerance box.
        e.Handled = NativeMethods.FilterKeyChar(txt, keyChar, False)
    End Sub

    Private Sub cmdSelectBarrier_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSelectBarrier.Click
        ' As with the reference picker, a barrier can only be chosen after the network is set.
        If txtInputNetwork.Text = String.Empty Then
            MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If
        Try
            Dim fileBarrierName As String
            Dim fobj As GeoFileItem
            '
            Dim fileDialog = New ValbeLix
            Dim p = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(p)
            '
            Dim entityFilter As Predicate(Of GeoCore.Tools.FileItem) = AddressOf filterEntDialogByGeoType
            fileDialog.Filter = entityFilter
            Dim res = fileDialog.ShowDialog()
            '
            fobj = fileDialog.GeoFileItem
            If fobj Is Nothing Then Exit Sub

            fileBarrierName = fobj.FullFeatureName
            If fobj.FileType = GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = fobj.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fobj.FullFileName)
            End If
            '
            Dim barrierNum = cmbBarrier.Items.Add(fileBarrierName)
            Dim npos As Integer = cmbBarrier.Items.Count - 1
            ' Selecting the new item can also raise cmbBarrier_TextChanged, which fills directions
            ' and validates too; the calls below cover the case where the text does not change.
            cmbBarrier.SelectedIndex = npos
            ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))
            checkAnalysisData()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbBarrier_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbBarrier.TextChanged
        ' The direction list is rebuilt from the barrier name on every text change, so typing or
        ' clearing the barrier keeps the direction choices in step with it.
        ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))
        checkAnalysisData()
    End Sub
#End Region

End Class
