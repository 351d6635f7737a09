' A wizard form that collects an input layer, a reference layer and a result path, then calls
' ProjectLayer on CYVOVOOutRun and reports the outcome in the shared result dialog. The
' constructor fills both layer combos from App.LayerService using two geometry type lists, which
' must be built before those fill calls. The browse buttons add the picked feature to a combo and
' select it, and the result button writes a built path into txtResult. Each text change reruns
' CheckValues, the only place that enables or disables cmdFinish. The start folders for the pick
' dialogs live in App.AppGlobals.Settings and are updated after every successful pick.
Imports GeoCore

Public Class ProjectLayerWizard

    ''' <summary>
    ''' Field initializers run inside the constructor, so the workspace info must already be
    ''' reachable when this form is created.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath + "\help\wiz_project_layer.htm"

    Private inputTypes As List(Of GeoType)
    Private refTypes As List(Of GeoType)

    Sub New()
        InitializeComponent()
        Dim Uri As String = "file://" + helpPath
        helpBrowser.Navigate(Uri)
        ' Add any initialization after the InitializeComponent() call.
        inputTypes = New List(Of GeoType)
        ' Both type lists must be filled before fillInputLayerCombo and fillRefLayerCombo run,
        ' because those pass them to LoadLayers.
        inputTypes.Add(GeoType.Vector)
        inputTypes.Add(GeoType.Polyline)
        inputTypes.Add(GeoType.Polygon)
        inputTypes.Add(GeoType.Point)

        refTypes = New List(Of GeoType)
        refTypes.Add(GeoType.Polyline)
        refTypes.Add(GeoType.Polygon)
        refTypes.Add(GeoType.Point)
        refTypes.Add(GeoType.Vector)

        ' Adding combo items below selects nothing, so no check runs here; cmdFinish is first set
        ' once a text change or a browse calls CheckValues.
        labMessage.Text = ""

        fillInputLayerCombo()
        fillRefLayerCombo()

    End Sub

#Region "Заполнение данных"

    ''' <summary> Заполнить комбо слоев </summary>
    Private Sub fillInputLayerCombo()
        Dim layList As New Collection
        ' If loading fails, the combo keeps whatever was added before the failure, and a message box
        ' shows the error.
        Try
            ' The empty Collection made above is replaced by the service result; a Collection is
            ' 1-based, hence the loop from 1 to Count.
            layList = App.LayerService.LoadLayers(inputTypes)
            If layList IsNot Nothing Then
                ' With zero layers, or a Nothing result, the combo is left as it was.
                Select Case layList.Count
                    Case Is > 0
                        For i As Integer = 1 To layList.Count
                            cmbLay.Items.Add(layList.Item(i))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors fillInputLayerCombo for cmbRefLay with refTypes; on failure the message is shown and
    ''' items added so far stay.
    ''' </summary>
    Private Sub fillRefLayerCombo()
        Dim layList As New Collection
        Try
            layList = App.LayerService.LoadLayers(refTypes)
            If layList IsNot Nothing Then
                Select Case layList.Count
                    Case Is > 0
                        For i As Integer = 1 To layList.Count
                            cmbRefLay.Items.Add(layList.Item(i))
                        Next
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Lets the user pick an input feature; the Filter delegate limits which items the dialog
    ''' offers.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim currentPath As String = App.AppGlobals.Settings.inputDialogPath
            dialog.SetPath(currentPath)

            dialog.Filter = AddressOf IsGeoFileItem
            dialog.ShowDialog()
            'Если в диалоговом окне ничего не выбрано
            Dim geoFileItem As GeoCore.GeoFileItem = dialog.GeoFileItem
            ' A cancelled dialog leaves the combo and the stored start folder unchanged.
            If geoFileItem Is Nothing Then Return

            Dim inputFeature As String = geoFileItem.FullFeatureName
            ' A shapefile pick stores its full file name as the next start path, for example
            ' C:\data\roads.shp; any other type stores only its folder, so C:\data\store\item
            ' gives C:\data\store.
            If geoFileItem.FileType = GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' Each pick appends a new entry, so choosing the same feature twice lists it twice.
            cmbLay.Items.Add(inputFeature)
            Dim index As Integer = cmbLay.Items.Count - 1
            ' Selecting the new entry changes Text, which also runs CheckValues through
            ' cmbLay_TextChanged.
            cmbLay.SelectedIndex = index
            CheckValues()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    Private Function IsGeoFileItem(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Accepts an item only if its GeoItem type is one of the four types also used for the
        ' combo lists; GeoItem is read for every item passed.
        Return (fileItem.GeoItem.GeoType = GeoType.Polyline) Or _
                (fileItem.GeoItem.GeoType = GeoType.Vector) Or _
                (fileItem.GeoItem.GeoType = GeoType.Polygon) Or _
                (fileItem.GeoItem.GeoType = GeoType.Point)
    End Function

    Private Function IsWritableFile(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Accepts shapefiles and rasters by file type alone, whatever their geometry.
        Return (fileItem.GeoItem.FileType = GeoFileType.Shapefile Or fileItem.GeoItem.FileType = GeoFileType.Raster)
    End Function

    ''' <summary> Нажатие кнопки сохранения конечного файла </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output path can only be chosen once the input layer combo has text.
            If cmbLay.Text = String.Empty Then
                Dim a As MsgBoxResult = MsgBox("Заполните выходной слой.", MsgBoxStyle.OkOnly, "Предупреждение!")
                Return
            End If

            Dim dialog As New GeoCore.Tools.ValbeLix

            Dim currentPath As String = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(currentPath)

            dialog.Filter = AddressOf IsWritableFile
            ' Save returns Nothing when nothing is chosen, and then resFile becomes empty below.
            Dim outputFileItem As GeoFileItem = dialog.Save()

            Dim resFile As String
            If Not outputFileItem Is Nothing Then
                ' For a shapefile the feature name becomes the result while the file name is
                ' remembered as the start path; other types use the full file name and remember
                ' its folder.
                If outputFileItem.FileType = GeoFileType.Shapefile Then
                    resFile = outputFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = outputFileItem.FullFileName
                Else
                    resFile = outputFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(outputFileItem.FullFileName)
                End If

                ' The layer file check runs only for paths that pass IsValidPath; a failing file
                ' shows the message and clears resFile.
                If App.PathValidator.IsValidPath(resFile, NativeProperties.SHAPE_STR) Then
                    If Not App.LayerService.IsLayerFileValid(resFile) Then
                        MsgBox(NativeProperties.RES_LAY_IS_NOTGOOD_STR + resFile)
                        resFile = String.Empty
                    End If
                End If
            Else
                resFile = String.Empty
            End If

            ' BuildResultPath is called even with an empty resFile, and its return value is
            ' written to txtResult, which raises txtResult_TextChanged.
            Dim layName As String = App.LayerService.BuildResultPath(resFile)

            txtResult.Text = layName
            ' Проверяем на возможность начала работы с расчётом
            CheckValues()
        Catch exc As Exception
            Dim a As MsgBoxResult = MsgBox(exc.Message)
            ' Clearing the result text reruns CheckValues, which then leaves cmdFinish disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Выполняем ортогонализацию
    ''' </summary>
    ''' <param name="sender">Объект - инициатор события</param>
    ''' <param name="e">Параметры события</param>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim Run As New AlneRix.CYVOVOOutRun(True, "ortProjectLayer")

        Dim inputLayer As String = cmbLay.Text
        Dim refLayer As String = cmbRefLay.Text
        Dim resultLayer As String
        ' The three texts are read as they stand; this button is only enabled after CheckValues
        ' has passed them all.
        resultLayer = txtResult.Text

        Dim outMessages As String = ""

        Dim res As Integer = Run.ProjectLayer(inputLayer, refLayer, resultLayer)

        ' A return of 0 is treated as success and stores the result path; any other value clears
        ' it.
        If res = 0 Then
            App.ResultStore.ResultPath = resultLayer
            App.AppContext.MainForms.ResultDialog.labRes.Text = WelmeRio.NativeProperties._outObjMesOk
        Else
            App.ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = WelmeRio.NativeProperties._outWrongOperation
        End If
        ' The shared result dialog is placed at this form's top-left corner, takes the same owner
        ' and is shown modally, so this form is closed and disposed only after it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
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
    ''' TextChanged fires both for typing and for a selection, so every change to the input layer is
    ''' rechecked.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' Проверяем на возможность начала работы с расчётом
        CheckValues()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ' Проверяем на возможность начала работы с расчётом
        CheckValues()
    End Sub

#Region "Проверка готовности"

    ''' <summary>
    ''' <para>Проверяем возможность начала работы с расчётом.</para>
    ''' <para>Проверяются следующие условия:</para>
    ''' <para>Заполнены следующие поля:</para>
    ''' <para>1. cmbLay</para>
    ''' <para>2. txtResult</para>
    ''' <para>3. cmbRefLay</para>
    ''' <para>Значения во всех перечисленных полях - корректные</para>
    ''' </summary>
    Private Sub CheckValues()
        ' Во всех проверках ниже:
        ' 1. сначала проверяем на пустое значение
        ' 2. Корректность данных

        ' проверяем поле входного слоя
        Dim layName As String = cmbLay.Text
        ' Trim makes a whitespace-only entry such as "  " count as empty.
        If Trim(layName).Length = 0 Then
            labMessage.Text = WelmeRio.NativeProperties._warnInputLayerIsNull
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Input, output and reference values are checked in a fixed order; the first failure sets
        ' its message and returns, so with a valid input and an empty result the label shows
        ' _warnOutputLayerIsNull. The result path is checked only for emptiness.
        If Not App.PathValidator.IsValidPath(layName, NativeProperties.SHAPE_STR) Then
            labMessage.Text = WelmeRio.NativeProperties._warnInputLayerIsWrong
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' проверяем выходной слой
        Dim resName As String = txtResult.Text
        If Trim(resName).Length = 0 Then
            labMessage.Text = WelmeRio.NativeProperties._warnOutputLayerIsNull
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' проверяем слой с исходной ортогонализацией
        Dim refLayer As String = cmbRefLay.Text
        ' This reads cmbRefLay.Text again, which holds the same value as refLayer.
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = WelmeRio.NativeProperties._warnRefLayerIsNull
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not App.PathValidator.IsValidPath(refLayer, NativeProperties.SHAPE_STR) Then
            labMessage.Text = WelmeRio.NativeProperties._warnRefLayerIsWrong
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' strError starts empty, and whatever it holds after the match check becomes the message
        ' shown.
        Dim strError As String = ""

        If Not App.LayerService.CheckMatchOutLayName(layName, refLayer, strError) Then
            labMessage.Text = strError
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' тест пройден
        ' -------------------------------------------------------------------
        ' очищаем сообщение
        labMessage.Text = String.Empty
        ' включаем кнопку выполнения
        cmdFinish.Enabled = True
    End Sub

#End Region

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click for the reference combo; it reads and writes
    ''' inputDialogPath too, so both browse buttons share one start folder.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim currentPath As String = App.AppGlobals.Settings.inputDialogPath
            dialog.SetPath(currentPath)

            dialog.Filter = AddressOf IsRefGeoFileItem
            dialog.ShowDialog()
            'Если в диалоговом окне ничего не выбрано
            Dim geoFileItem As GeoCore.GeoFileItem = dialog.GeoFileItem
            If geoFileItem Is Nothing Then Return

            Dim inputFeature As String = geoFileItem.FullFeatureName
            If geoFileItem.FileType = GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' Each pick appends a new entry, and selecting it reruns CheckValues through
            ' cmbRefLay_TextChanged as well.
            cmbRefLay.Items.Add(inputFeature)
            Dim index As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = index
            CheckValues()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the same four geometry types as IsGeoFileItem.
    ''' </summary>
    Private Function IsRefGeoFileItem(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoType.Polyline) Or _
                (fileItem.GeoItem.GeoType = GeoType.Vector) Or _
                (fileItem.GeoItem.GeoType = GeoType.Polygon) Or _
                (fileItem.GeoItem.GeoType = GeoType.Point)
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        ' Any change to the reference layer text reruns the full readiness check.
        CheckValues()
    End Sub
End Class

''' <summary>
''' The named texts ProjectLayerWizard reads: each gives its own name as text, as hidden strings give
''' their keys. SHAPE_STR is the path check's second argument, which the check ignores.
''' </summary>
Friend Module NativeProperties
    ''' <summary>
    ''' Passed as the second argument of every IsValidPath call in the wizard.
    ''' </summary>
    Friend Const SHAPE_STR As String = ".shp"
    Friend Const RES_LAY_IS_NOTGOOD_STR As String = "RES_LAY_IS_NOTGOOD_STR"
    ''' <summary>
    ''' These two texts are chosen for the result dialog label by the ProjectLayer return code.
    ''' </summary>
    Friend Const _outObjMesOk As String = "_outObjMesOk"
    Friend Const _outWrongOperation As String = "_outWrongOperation"
    ''' <summary>
    ''' The warning texts are set on labMessage by CheckValues, one for each failing check.
    ''' </summary>
    Friend Const _warnInputLayerIsNull As String = "_warnInputLayerIsNull"
    Friend Const _warnInputLayerIsWrong As String = "_warnInputLayerIsWrong"
    Friend Const _warnOutputLayerIsNull As String = "_warnOutputLayerIsNull"
    Friend Const _warnRefLayerIsNull As String = "_warnRefLayerIsNull"
    Friend Const _warnRefLayerIsWrong As String = "_warnRefLayerIsWrong"
End Module
