' Collects an input layer of point, multipoint, polyline or polygon type, a polygon reference
' layer with one of its field names, an output directory and a prefix, then runs a
' split-by-location tool on them. The constructor shows the help page and fills both layer lists
' from the layer service using geometry-type filters, and the picker buttons can append further
' layers. Changes to the input layer, reference layer or output path all pass through CheckValues,
' which enables Finish only when all three are set and both layer names pass path validation.
' Finish validates the layer pair again, runs the tool, shows the shared result dialog, and then
' closes and disposes the form.
Imports GeoCore
Imports GeoCore.Tools

Public Class SplitByLocationWizard


    ''' <summary>
    ''' Runs as a field initializer before the constructor body, so the workspace info must already
    ''' be available when the form is created.
    ''' </summary>
    Private helpFilename As String = App.AppContext.Workspace.Info.DirectoryPath + HELP_AB2PIxml
    ''' <summary>
    ''' inputItems holds the four geometry types allowed for the input layer, and inputItems2 holds
    ''' only polygons for the reference layer.
    ''' </summary>
    Private inputItems, inputItems2 As List(Of GeoType)
    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' Show Help
        Dim command As String = HELPFILE_START + helpFilename + HELPFILE_END
        ' The help command is the start constant, the file path and the end constant joined
        ' together, and it is loaded into the embedded browser.
        helpBrowser.Navigate(command)

        ' Both filter lists have to be built before FillInputLayer and FillInputLayer2 below read
        ' them.
        inputItems = New List(Of GeoCore.GeoType)
        inputItems.Add(GeoCore.GeoType.Point)    'инициализируем аргумент-фильтр
        inputItems.Add(GeoCore.GeoType.Multipoint)    'инициализируем аргумент-фильтр
        inputItems.Add(GeoCore.GeoType.Polyline)    'инициализируем аргумент-фильтр
        inputItems.Add(GeoCore.GeoType.Polygon)    'инициализируем аргумент-фильтр

        inputItems2 = New List(Of GeoCore.GeoType)
        inputItems2.Add(GeoCore.GeoType.Polygon)    'инициализируем аргумент-фильтр


        ' CheckValues is not called here, so Finish keeps its state from InitializeComponent until
        ' one of the watched texts changes.
        labMessage.Text = String.Empty
        ' Fill input layer
        FillInputLayer()
        FillInputLayer2()
    End Sub

    ''' <summary>
    ''' The layer service returns a one-based Collection, so the loop runs from 1 to Count. If it
    ''' returns Nothing or an empty collection, cmbLay stays unchanged. An exception is shown as a
    ''' message box, and any items not yet added are skipped.
    ''' </summary>
    Private Sub FillInputLayer()
        Dim inpIndex As Integer
        Dim inpdecs As Collection
        Try
            inpdecs = App.LayerService.LoadLayers(inputItems)
            If inpdecs IsNot Nothing Then
                If inpdecs.Count > 0 Then
                    For inpIndex = 1 To inpdecs.Count
                        cmbLay.Items.Add(inpdecs.Item(inpIndex))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as FillInputLayer, but it uses the polygon-only filter and fills cmbRefLay.
    ''' </summary>
    Private Sub FillInputLayer2()
        Dim inpIndex As Integer
        Dim inpdecs As Collection
        Try
            inpdecs = App.LayerService.LoadLayers(inputItems2)
            If inpdecs IsNot Nothing Then
                If inpdecs.Count > 0 Then
                    For inpIndex = 1 To inpdecs.Count
                        cmbRefLay.Items.Add(inpdecs.Item(inpIndex))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub



    ''' <summary>
    ''' The picker opens at the saved input path and lists only files accepted by
    ''' InputFilterFileItem. If the user cancels, GeoFileItem is Nothing and nothing changes.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim ofd As New ValbeLix
            Dim intStartPath As String = App.AppGlobals.Settings.inputDialogPath
            ofd.SetPath(intStartPath)
            ofd.Filter = AddressOf InputFilterFileItem
            ofd.ShowDialog()
            Dim my_FileItem As GeoFileItem
            my_FileItem = ofd.GeoFileItem
            If my_FileItem Is Nothing Then
                Return
            Else
                Dim layerName As String
                layerName = my_FileItem.FullFeatureName
                ' For a shapefile the full file name is remembered, and for any other type its
                ' parent directory, so the next picker reopens there.
                If my_FileItem.FileType = GeoFileType.Shapefile Then
                    App.AppGlobals.Settings.inputDialogPath = my_FileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(my_FileItem.FullFileName)
                End If
                cmbLay.Items.Add(layerName)
                ' The new item is appended, so with three preloaded layers it lands at index 3 and
                ' is selected. Selecting it also changes the text, which triggers CheckValues
                ' through cmbLay_TextChanged.
                Dim selectInd As Integer = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = selectInd
                CheckValues()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Accepts the same four types as inputItems, so the picker and the preloaded list agree only
    ''' while both are kept in step.
    ''' </summary>
    Private Function InputFilterFileItem(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return ((item.GeoItem.GeoType = GeoCore.GeoType.Point) Or (item.GeoItem.GeoType = GeoCore.GeoType.Multipoint) Or (item.GeoItem.GeoType = GeoCore.GeoType.Polyline) Or (item.GeoItem.GeoType = GeoCore.GeoType.Polygon))
    End Function

    ''' <summary>
    ''' Polygon only, matching inputItems2.
    ''' </summary>
    Private Function InputFilterFileItem2(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return ((item.GeoItem.GeoType = GeoCore.GeoType.Polygon))
    End Function

    ''' <summary>
    ''' Only folders are offered, because the result is a directory.
    ''' </summary>
    Private Function OutputFilterFileItem(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoCore.GeoFileType.Folder)
    End Function

    ''' <summary>
    ''' An input layer must be chosen first. The chosen folder's full name becomes the output
    ''' directory.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(My.Resources.it_is_need_to_define_input_lay_part_1, , My.Resources.it_is_need_to_define_input_lay_part_2)
                Return
            End If
            ' Save Result
            Dim ofd As New ValbeLix
            Dim intStartPath As String = App.AppGlobals.Settings.outputDialogPath
            ofd.SetPath(intStartPath)
            ofd.Text = My.Resources.choice_directory_output_layer
            ofd.Filter = AddressOf OutputFilterFileItem
            Dim resultFileItem As GeoFileItem = ofd.SaveToWorkplace
            Dim directoryName As String
            Dim resDirectory As Boolean
            If resultFileItem Is Nothing Then 'if user did not select a layer 
                directoryName = String.Empty
            Else
                directoryName = resultFileItem.FullFileName
                ' The saved path is the parent of the chosen folder, so choosing data\out\run1
                ' makes the next dialog start in data\out.
                App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(resultFileItem.FullFileName)
                resDirectory = IO.Directory.Exists(directoryName)
                If Not resDirectory Then
                    ' If the folder does not exist, the result text is cleared and CheckValues is
                    ' triggered through txtResult_TextChanged.
                    Dim tmpRes As MsgBoxResult = MsgBox(My.Resources.not_exists_directory_output + directoryName)
                    txtResult.Text = String.Empty
                    Return
                End If
            End If
            txtResult.Text = Trim(directoryName)
            CheckValues()
        Catch ex As Exception
            Dim Tmpres As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        ' The tool object is created before validation, so it is also created when validation
        ' fails.
        Dim doTool As New AlneRix.CYVOVOOutRun(True, My.Resources.lawysplitter)
        Dim inputName As String = cmbLay.Text
        Dim refAreaName As String = cmbRefLay.Text
        Dim outputName As String = txtResult.Text

        Dim errString As String = ""
        ' CheckLayerSelection checks the input and reference names and writes a reason into
        ' errString. On failure that reason is shown and the wizard closes without running the
        ' tool.
        Dim resRef As Boolean = App.InputValidator.CheckLayerSelection(inputName, errString, refAreaName)
        If resRef = False Then
            ' error
            App.AppContext.MainForms.ResultDialog.labRes.Text = errString
            ' The result dialog is placed at the wizard's top-left corner and owned by the
            ' wizard's owner.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            ' Return is needed after Dispose so that nothing further touches the disposed
            ' controls.
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim intPrefixText As String = txtPrefix.Text
        ' CheckValues does not check the field name or the prefix, so either may reach the tool
        ' empty.
        Dim intFieldNames As String = cmbDisFields.Text

        ' The tool's integer code is compared with ResultCode.Success. Any other code clears the
        ' stored result path and appends the warning text for that code.
        Dim n_res As Integer = doTool.SplitByLocation(inputName, refAreaName, outputName, intFieldNames, intPrefixText)
        If n_res = ResultCode.Success Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.successful_result
        Else
            App.ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.error_execution + GetStringWarning(n_res)
        End If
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
    ''' TextChanged fires both when the user types and when an item is selected, so every kind of
    ''' change is revalidated.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckValues()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckValues()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input name, output path, then reference name. The first failure
    ''' sets its message, disables Finish and stops, so only one problem is shown at a time.
    ''' </summary>
    Private Sub CheckValues()
        Dim layName As String = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = My.Resources.input_layer_not_defined
            cmdFinish.Enabled = False
            Return
        Else
            Dim errString As String = "Ошибка: "
            ' The text IsValidPath leaves in errString is not displayed. A fixed resource message
            ' is shown instead.
            If Not App.PathValidator.IsValidPath(layName, errString) Then
                labMessage.Text = My.Resources.error_base_fileName
                cmdFinish.Enabled = False
                Return
            End If
        End If
        Dim resultMap As String = txtResult.Text
        ' The output path is checked only for being non-blank here. Directory existence is checked
        ' only when the path comes from cmdResult_Click.
        If Trim(resultMap).Length = 0 Then
            labMessage.Text = My.Resources.path_output_directory_not_defined
            cmdFinish.Enabled = False
            Return
        End If

        ' reflayer

        Dim refLayName As String = cmbRefLay.Text
        ' The reference layer is checked last, so its messages appear only after the input layer
        ' and output path are both valid.
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = "Не задано имя слоя зон распределения"
            cmdFinish.Enabled = False
            Return
        Else
            Dim errString As String = "Ошибка: "
            If Not App.PathValidator.IsValidPath(refLayName, errString) Then
                labMessage.Text = "В имени слоя зон присутствуют недопустимые символы"
                cmdFinish.Enabled = False
                Return
            End If
        End If
        ' Reaching this point means every check passed, so the message is cleared and Finish is
        ' enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Mirrors cmdInputLayer_Click but accepts only polygons. It shares inputDialogPath with the
    ''' input picker, so each picker starts where the other left off.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim ofd As New ValbeLix
            Dim intStartPath As String = App.AppGlobals.Settings.inputDialogPath
            ofd.SetPath(intStartPath)
            ofd.Filter = AddressOf InputFilterFileItem2
            Dim dr As DialogResult = ofd.ShowDialog
            Dim my_FileItem As GeoFileItem
            my_FileItem = ofd.GeoFileItem
            If my_FileItem Is Nothing Then
                Return
            Else
                Dim layerName As String
                layerName = my_FileItem.FullFeatureName
                If my_FileItem.FileType = GeoFileType.Shapefile Then
                    App.AppGlobals.Settings.inputDialogPath = my_FileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(my_FileItem.FullFileName)
                End If
                ' Selecting the new item changes cmbRefLay's text, which refills the field list
                ' through cmbRefLay_TextChanged.
                cmbRefLay.Items.Add(layerName)
                Dim selectInd As Integer = cmbRefLay.Items.Count - 1
                cmbRefLay.SelectedIndex = selectInd
                CheckValues()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Fields are reloaded before validation so the list always belongs to the current reference
    ''' layer.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        FillDisFields()
        CheckValues()
    End Sub

    ''' <summary>
    ''' The list is cleared first so fields from a previous reference layer never remain. An empty
    ''' name or a Nothing result leaves it empty. The name is not trimmed, so a name made only of
    ''' spaces is still passed to the field service.
    ''' </summary>
    Private Sub FillDisFields()
        cmbDisFields.Items.Clear()
        Dim refLayername As String = cmbRefLay.Text
        If refLayername.Length = 0 Then
            Return
        End If

        Dim alItems As Collections.Generic.List(Of String) = App.FieldService.GetFieldNamesList(refLayername, GeoType.Table, False)
        If alItems Is Nothing Then
            Return
        End If

        For Each it_name As String In alItems
            cmbDisFields.Items.Add((it_name))
        Next

    End Sub

End Class
