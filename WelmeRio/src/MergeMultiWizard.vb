' A wizard form for merging several layers into a base layer and writing the result to an output
' layer. The user picks a base layer in cmbLay, adds merge layers to lst2, and picks an output in
' txtResult. Every change to these runs CheckInputLayers, the only code that enables cmdFinish.
' CheckInputLayers also stores the base layer's geometry type name in _configFieldsTypeName, which
' SelectionFilter then uses to show only matching layers in the merge picker. cmdFinish joins lst2
' in its current order into one string, runs outRun.MergeMulti, and reports the outcome in the
' shared ResultDialog.
Imports App
Imports GeoCore

Public Class MergeMultiWizard
    ''' <summary>
    ''' Built from the workspace directory plus a looked-up suffix; used to find the help page.
    ''' </summary>
    Dim workDirName As String
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; both lists hold polygon, polyline, point
    ''' and raster.
    ''' </summary>
    Private _baseLayers As List(Of GeoType), _mergingLayers As List(Of GeoType)
    ''' <summary>
    ''' Base layer's geometry type name as returned by LayerService.GetLayerGeoType. It is compared
    ''' against each merge layer, and SelectionFilter maps it back to a GeoType.
    ''' </summary>
    Dim _configFieldsTypeName As String

    Public Sub New()
        ' The workspace path must be set before the help URL below is built from it.
        Me.workDirName = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

        ' Вызов конструктора для дизайнера.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        '
        Dim helpFile As String = "file://" & workDirName & StringTable.Lookup(89195)
        Me.helpBrowser.Navigate(helpFile)
        _baseLayers = New List(Of GeoType)
        ' The base and merge lists hold the same four types, so both controls start with the same
        ' layers.
        _baseLayers.Add(GeoType.Polygon)
        _baseLayers.Add(GeoType.Polyline)
        _baseLayers.Add(GeoType.Point)
        _baseLayers.Add(GeoType.Raster)

        _mergingLayers = New List(Of GeoType)
        _mergingLayers.Add(GeoType.Polygon)
        _mergingLayers.Add(GeoType.Polyline)
        _mergingLayers.Add(GeoType.Point)
        _mergingLayers.Add(GeoType.Raster)

        Me.labMessage.Text = ""
        _configFieldsTypeName = String.Empty

        ' Runs after InitializeComponent because both fill methods write into designer controls.
        Call FillComboFromVector()
        Call FillMergeLst()
    End Sub

    Private Sub FillComboFromVector()
        Dim coll As New Microsoft.VisualBasic.Collection
        Try
            ' A failure while loading is shown in a message box, leaving the combo empty or partly
            ' filled.
            coll = LayerService.LoadLayers(_baseLayers)

            If coll IsNot Nothing Then
                If coll.Count > 0 Then
                    Dim totalLayers As Integer = coll.Count
                    ' Microsoft.VisualBasic.Collection is 1-based, so the loop runs from 1 to
                    ' Count.
                    For tCounter = 1 To totalLayers
                        cmbLay.Items.Add(coll.Item(tCounter))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub FillMergeLst()
        Dim coll As New Microsoft.VisualBasic.Collection
        Try
            ' Same loading as FillComboFromVector, but into lst2 with the merge type list.
            coll = LayerService.LoadLayers(_mergingLayers)

            If coll IsNot Nothing Then
                If coll.Count > 0 Then
                    Dim totalLayers As Integer = coll.Count
                    For tCounter = 1 To totalLayers
                        lst2.Items.Add(coll.Item(tCounter))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim selectedVector As String
            Dim f As GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim path As String = AppGlobals.Settings.inputDialogPath
            ' Reopens the picker where the last input was chosen; the setting is updated below.
            dlg.SetPath(path)
            dlg.Filter = AddressOf isFeatureFilter

            dlg.ShowDialog()
            f = dlg.GeoFileItem
            ' A cancelled dialog yields no item, and the combo is left unchanged.
            If f Is Nothing Then Exit Sub

            selectedVector = f.FullFeatureName

            ' For a file geodatabase the remembered path is the geodatabase itself; otherwise it
            ' is the folder holding the file.
            If f.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = f.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(f.FullFileName)
            End If
            cmbLay.Items.Add(selectedVector)
            Dim layItem As Integer = cmbLay.Items.Count - 1
            ' Selecting the new item changes cmbLay.Text, which raises cmbLay_TextChanged and
            ' clears lst2. Merge layers chosen for a previous base are discarded.
            Me.cmbLay.SelectedIndex = layItem

            Call CheckInputLayers()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function isFeatureFilter(f As GeoCore.Tools.FileItem) As Boolean
        ' Accepts any of the four geometry types the wizard handles as a base layer.
        Return f.GeoItem.GeoType = GeoType.Polygon Or f.GeoItem.GeoType = GeoType.Polyline Or f.GeoItem.GeoType = GeoType.Point Or f.GeoItem.GeoType = GeoType.Raster
    End Function

    Private Function isFileOrGdbFilter(f As GeoCore.Tools.FileItem) As Boolean
        ' Output targets are limited to a file geodatabase or a shapefile.
        Return f.GeoItem.FileType = GeoFileType.FileGDB Or f.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output is only asked for once a base layer is named.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox("Не задан базовый слой", , StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim selectedVector As String
            Dim tMergeRes As Boolean
            Dim f As GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim path As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(path)
            dlg.Filter = AddressOf isFileOrGdbFilter
            f = dlg.Save()

            If f IsNot Nothing Then
                ' Inside a geodatabase the output is addressed by feature name; a shapefile is
                ' addressed by its file path.
                If f.FileType = GeoFileType.FileGDB Then
                    selectedVector = f.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = f.FullFileName
                Else
                    selectedVector = f.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(f.FullFileName)
                End If

                If PathValidator.IsValidPath(selectedVector) Then
                    ' A chosen path that passes PathValidator but fails IsLayerFileValid is
                    ' reported and cleared to empty.
                    tMergeRes = LayerService.IsLayerFileValid(selectedVector)
                    If Not tMergeRes Then
                        MsgBox("Выходной слой не существует " & selectedVector)
                        selectedVector = String.Empty
                    End If
                End If
            Else
                selectedVector = String.Empty
            End If
            ' Runs even when selectedVector is empty, for example after a cancelled dialog.
            ' Setting txtResult raises txtResult_TextChanged, so CheckInputLayers runs before the
            ' explicit call below as well.
            Dim resFilter As String = LayerService.BuildResultPath(selectedVector)
            Me.txtResult.Text = resFilter
            Call CheckInputLayers()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' An exception leaves the output box empty, which keeps cmdFinish disabled.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub


    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim baseLayer As String = Me.cmbLay.Text
        Dim resLayer As String = Me.txtResult.Text
        Dim refLayer As String = ""

        ' Without a passing license check no merge is attempted, and the result dialog reports the
        ' task as interrupted.
        If InputValidator.checkExtensionLicense() Then
            Dim cntr As Integer
            Dim txtStrRes As String = String.Empty
            Dim tMergeRes As Integer
            ' Every merge layer, including the last, is followed by the separator. With items A
            ' and B the string is A, separator, B, separator. List order is kept, so the up/down
            ' buttons set the merge order.
            For cntr = 0 To Me.lst2.Items.Count - 1
                txtStrRes = txtStrRes & Me.lst2.Items.Item(cntr).ToString & StringTable.Lookup(5274)
            Next
            tMergeRes = outRun.MergeMulti(baseLayer, txtStrRes, resLayer)

            ' A zero return from MergeMulti is treated as success, and only then is the output
            ' path saved. Any other value clears ResultStore.ResultPath.
            If tMergeRes = 0 Then
                ResultStore.SaveResultPath(resLayer)
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Готово!"
            Else
                ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Ошибка создания слоя!"
            End If
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            ' The result dialog opens at the wizard's position with the same owner. The wizard
            ' closes and is disposed only after that modal dialog returns.
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim msp = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else
            ' Return to Main GUI
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Задача прервана"
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim msp = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' Merge layers must share the base layer's geometry type, so any edit to the base text
        ' empties the merge list.
        Me.lst2.Items.Clear()
        Call CheckInputLayers()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Call CheckInputLayers()
    End Sub
    Private Sub CheckInputLayers()
        Dim baseLayer As String = Me.cmbLay.Text
        Dim resLayer As String
        Dim layer As String
        Dim layRes As String

        ' Checks run in a fixed order, and each failure shows its own message and disables
        ' cmdFinish. The order is: base present, base path valid, output present, at least one
        ' merge layer, then each merge layer's path and type. With an empty base,
        ' _configFieldsTypeName keeps its previous value.
        If Trim(baseLayer).Length = 0 Then
            Me.labMessage.Text = "Укажите базовый слой"
            Me.cmdFinish.Enabled = False
        Else
            If Not PathValidator.IsValidPath(baseLayer) Then
                Me.labMessage.Text = "Не верно формат базового слоя"
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If

            ' Computed before the output check, so SelectionFilter has a type once a valid base is
            ' given even if no output is set yet.
            _configFieldsTypeName = LayerService.GetLayerGeoType(baseLayer)

            resLayer = Me.txtResult.Text

            If Trim(resLayer).Length = 0 Then
                Me.labMessage.Text = "Укажите результирующий слой"
                Me.cmdFinish.Enabled = False
            Else
                If Me.lst2.Items.Count = 0 Then
                    Me.labMessage.Text = "Укажите объединяющий слой"
                    Me.cmdFinish.Enabled = False
                Else

                    ' Stops at the first invalid or mismatched merge layer and names it in the
                    ' message.
                    For cntr_1 = 0 To Me.lst2.Items.Count - 1
                        layer = Me.lst2.Items.Item(cntr_1).ToString
                        If Not PathValidator.IsValidPath(layer) Then
                            Me.labMessage.Text = "Не верный формат объединяющего слоя:" & vbCr & layer
                            Me.cmdFinish.Enabled = False
                            Exit Sub
                        End If
                        layRes = LayerService.GetLayerGeoType(layer)
                        ' Types are compared as the name strings returned by GetLayerGeoType, not
                        ' as GeoType values.
                        If layRes <> _configFieldsTypeName Then
                            Me.labMessage.Text = "Тип объединяющего не соответствует базовому слою:" & vbCr & layer
                            Me.cmdFinish.Enabled = False
                            Exit Sub
                        End If
                    Next
                    ' if all ok
                    Me.labMessage.Text = ""
                    ' Reached only when every merge layer matched the base type.
                    Me.cmdFinish.Enabled = True
                End If

            End If
        End If
    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim selectedVector As String
            Dim f As GeoFileItem
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim path As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(path)
            dlg.Filter = AddressOf SelectionFilter
            ' Multiple layers may be added at once; SelectionFilter limits them to the base
            ' layer's geometry type.
            dlg.MultiSelect = True
            dlg.ShowDialog()

            Dim layVectorName As String
            Dim totalLayers = dlg.SelectedItems.Count
            f = dlg.GeoFileItem

            ' If nothing is selected, lst2 and the remembered path are left unchanged.
            If totalLayers < 1 Then Exit Sub

            For tContLayers = 0 To dlg.SelectedItems.Count() - 1
                layVectorName = dlg.SelectedItems(tContLayers).FullFeatureName
                ' A layer named exactly like the base layer text is not added, so the base is not
                ' merged into itself.
                If layVectorName <> Me.cmbLay.Text Then
                    Me.lst2.Items.Add(layVectorName)
                End If
            Next
            selectedVector = f.FullFileName

            ' The remembered path comes from dlg.GeoFileItem, using the same geodatabase-or-folder
            ' rule as cmdInputLayer_Click.
            If f.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = f.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(f.FullFileName)
            End If
            Call CheckInputLayers()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function SelectionFilter(v As GeoCore.Tools.FileItem) As Boolean
        ' With no base type known, every layer is rejected, so a valid base must be set before
        ' merge layers can be picked. The names compared below are the strings GetLayerGeoType
        ' returns.
        If _configFieldsTypeName = String.Empty Then Return False
        If _configFieldsTypeName = "Полигон" Then Return v.GeoItem.GeoType = GeoType.Polygon
        If _configFieldsTypeName = "Линия" Then Return v.GeoItem.GeoType = GeoType.Polyline
        If _configFieldsTypeName = "Точка" Then Return v.GeoItem.GeoType = GeoType.Point
        If _configFieldsTypeName = "Растр" Then Return v.GeoItem.GeoType = GeoType.Raster
        Return False
    End Function

    Private Sub cmbLay_SelectedValueChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub lst1_SelectedIndexChanged(sender As Object, e As EventArgs)
        Call CheckInputLayers()
    End Sub

    Private Sub lst2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst2.SelectedIndexChanged
        ' The remove, up and down buttons are enabled only while at least one item is selected.
        If Me.lst2.Items.Count > 0 Then
            If Me.lst2.SelectedItems.Count > 0 Then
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
            cmd3.Enabled = False
            cmd4.Enabled = False
        End If

        Call CheckInputLayers()
    End Sub

    Private Sub cmd1_Click(sender As Object, e As EventArgs) Handles cmd1.Click
        Dim i As Integer
        ' Removes from the end so earlier indexes stay valid. With items 1 and 3 selected,
        ' removing 3 first leaves 1 in place; going upward, old 3 would shift to 2.
        For i = Me.lst2.Items.Count - 1 To 0 Step -1
            If Me.lst2.GetSelected(i) Then
                Me.lst2.Items.RemoveAt(i)
            End If
        Next
        Call CheckInputLayers()
    End Sub

    Private Sub cmd3_Click(sender As Object, e As EventArgs) Handles cmd3.Click
        ' Up
        If Me.lst2.SelectedIndex > 0 Then
            Dim selItem As String = Me.lst2.SelectedItem.ToString
            Dim selItemIndex As Integer = Me.lst2.SelectedIndex

            Me.lst2.Items.RemoveAt(selItemIndex)
            Me.lst2.Items.Insert(selItemIndex - 1, selItem)
            Me.lst2.SelectedIndex = selItemIndex - 1
        End If
    End Sub

    Private Sub cmd4_Click(sender As Object, e As EventArgs) Handles cmd4.Click
        ' Down
        If Me.lst2.SelectedIndex >= 0 And Me.lst2.SelectedIndex < Me.lst2.Items.Count - 1 Then
            Dim selItem As String = Me.lst2.SelectedItem.ToString
            Dim selItemIndex As Integer = Me.lst2.SelectedIndex

            Me.lst2.Items.RemoveAt(selItemIndex)
            Me.lst2.Items.Insert(selItemIndex + 1, selItem)
            Me.lst2.SelectedIndex = selItemIndex + 1
        End If
    End Sub
End Class
