' A wizard form that takes an input vector layer, an optional selection expression and an output
' target, runs a select-and-export, and reports the outcome in the shared result dialog. The
' constructor loads the help page and fills the layer combo from the layer service. The two picker
' buttons then fill the combo and txtResult. Every change to the combo text or to txtResult goes
' through refreshControlls, which decides whether the expression controls and the Finish button
' are enabled. The last input and output folders are kept in App.AppGlobals.Settings, so each file
' dialog reopens where the previous one left off.
Imports GeoCore

Public Class SelectAndExportWizard
    ''' <summary>
    ''' Built as a field initializer, so it runs before the constructor body and needs the workspace
    ''' to be available when the form is created.
    ''' </summary>
    Dim helpFolder As String = App.AppContext.Workspace.Info.DirectoryPath & "/Data/Translate/"
    Dim inLayerList As List(Of GeoCore.GeoType)

    Sub New()
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim helpFile As String = App.StringTable.Lookup(26263) & helpFolder & "/HelpWizards/SelectAndExportWizard.html"
        ' The help page address is a string-table prefix joined to the help folder path, and it is
        ' shown in the embedded browser.
        Me.helpBrowser.Navigate(helpFile)

        ' These are the geometry types offered as input; they match the four accepted by
        ' FilterVectorData, so change both together.
        inLayerList = New List(Of GeoCore.GeoType)
        inLayerList.Add(GeoType.Polygon)
        inLayerList.Add(GeoType.Polyline)
        inLayerList.Add(GeoType.Point)
        inLayerList.Add(GeoType.Multipoint)


        labMessage.Text = ""
        initializeControls()
    End Sub
    ''' <summary>
    ''' Начальная инициализация контролов
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initializeControls()
        Dim inputLay As New Collection

        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop below runs from 1
            ' to Count.
            inputLay = App.LayerService.LoadLayers(inLayerList)

            ' A null or empty list leaves the combo empty, and any load error is shown in a message
            ' box; the form still opens.
            If Not inputLay Is Nothing Then
                If inputLay.Count > 0 Then
                    For i = 1 To inputLay.Count
                        cmbLay.Items.Add(inputLay(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Обработчик кнопки для добавления файла в список слоев
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim outFeatureName As String
            Dim outFileItem As GeoFileItem

            Dim valbeLix As New GeoCore.Tools.ValbeLix
            ' The dialog opens at the last remembered input location and, through
            ' FilterVectorData, lists only items of the four vector geometry types.
            Dim inputPath As String = App.AppGlobals.Settings.inputDialogPath
            valbeLix.SetPath(inputPath)
            valbeLix.Filter = AddressOf FilterVectorData

            Dim res As DialogResult = valbeLix.ShowDialog      ' открываем файл для дальнейшей работы
            outFileItem = valbeLix.GeoFileItem
            ' When nothing was picked the handler returns, leaving both the combo and the
            ' remembered path unchanged.
            If outFileItem Is Nothing Then
                Return
            End If
            outFeatureName = outFileItem.FullFeatureName

            ' For a GeoPackage the remembered path is the package file itself; for anything else
            ' it is the folder, for example D:\gis\roads.shp is stored as D:\gis.
            If outFileItem.FileType = GeoFileType.GeoPackage Then
                App.AppGlobals.Settings.inputDialogPath = outFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(outFileItem.FullFileName)
            End If

            cmbLay.Items.Add(outFeatureName)
            ' The new entry is always last, so with three existing items it lands at index 3 and
            ' becomes the selection.
            Dim indLast As Integer = cmbLay.Items.Count - 1

            cmbLay.SelectedIndex = indLast
            refreshControlls()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selection predicate for the input dialog: true only when the item's geometry is polygon,
    ''' polyline, point or multipoint.
    ''' </summary>
    Private Function FilterVectorData(fileItem As Tools.FileItem) As Boolean
        FilterVectorData = fileItem.GeoItem.GeoType = GeoType.Polygon Or
         fileItem.GeoItem.GeoType = GeoType.Polyline Or
         fileItem.GeoItem.GeoType = GeoType.Point Or
         fileItem.GeoItem.GeoType = GeoType.Multipoint
    End Function

    ''' <summary>
    ''' Selection predicate for the output dialog: true only for GeoPackage or Shapefile items.
    ''' </summary>
    Private Function FilterFileType(fileItem As Tools.FileItem) As Boolean
        FilterFileType = fileItem.GeoItem.FileType = GeoCore.GeoFileType.GeoPackage Or
            fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Выбираем файл, в который идет сохранение
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdResult_Click(sender As Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen once an input layer is present; otherwise a
            ' string-table message is shown and nothing changes.
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If
            Dim outFeatureName As String
            Dim valbeLix As New GeoCore.Tools.ValbeLix
            Dim outputPath As String = App.AppGlobals.Settings.outputDialogPath
            valbeLix.SetPath(outputPath)
            valbeLix.Filter = AddressOf FilterFileType

            ' Save gives back Nothing when no target was chosen, which is handled by the Else
            ' branch below.
            Dim outFileItem As GeoFileItem = valbeLix.Save     ' Задаем параметры сохранения

            If Not outFileItem Is Nothing Then

                ' A GeoPackage target is named by its feature name, since the layer lives inside
                ' the package; other types are named by their full file name.
                If outFileItem.FileType = GeoFileType.GeoPackage Then
                    outFeatureName = outFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = outFileItem.FullFileName
                Else
                    outFeatureName = outFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(outFileItem.FullFileName)
                End If


                Dim outFileName As String = outFeatureName
                ' When the path validator accepts the target, the layer service must also accept
                ' it; if it does not, the user is warned and the name is cleared.
                Dim fileOutExist As Boolean = App.PathValidator.IsValidPath(outFileName, "")

                If fileOutExist = True Then
                    Dim er As MsgBoxResult

                    Dim isok As Boolean = App.LayerService.IsLayerFileValid(outFeatureName)

                    If isok = False Then
                        er = MsgBox(App.StringTable.Lookup(45431) & outFeatureName)

                        outFeatureName = String.Empty
                    End If

                End If


            Else
                ' With no target chosen the name is cleared too, and BuildResultPath still runs,
                ' replacing any earlier text in txtResult.
                outFeatureName = String.Empty
            End If

            Dim sqlExp As String = App.LayerService.BuildResultPath(outFeatureName)
            ' Setting txtResult raises its TextChanged handler, so the form state is recomputed
            ' before the explicit call below as well.
            txtResult.Text = sqlExp

            refreshControlls()
        Catch ex As Exception
            Dim er As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the result, when it held text, fires refreshControlls through TextChanged,
            ' which then disables Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub


    ''' <summary>
    ''' Обработчик нажатия кнопки "ГОТОВО" 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdFinish_Click(sender As Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim outputLayer As String = txtResult.Text
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        ' A return of 0 is the only value handled as success; any other value takes the failure
        ' branch and clears the stored result path.
        Dim ret As Integer = outRun.SelectAndExport(cmbLay.Text, txtResult.Text, txtExpression.Text)
        If ret = 0 Then
            'Загружаем слой
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The shared result dialog is placed at this wizard's position and given the same owner.
        ' It is shown modally, so the wizard closes only after that dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Закрываем форму
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Обработка событий изменения контролов
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Both text handlers call refreshControlls, so even typing directly into the combo
    ''' re-validates the form on every keystroke.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        refreshControlls()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As System.EventArgs) Handles txtResult.TextChanged
        refreshControlls()
    End Sub


    ''' <summary>
    ''' Проверка заполнения полей формы. Если заполнены все необходимые поля то
    ''' разблокируем кнопку ГОТОВО
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub refreshControlls()
        ' Checks run in order: an empty input or an input rejected by the path validator disables
        ' everything and returns. A valid input enables the expression controls, and Finish then
        ' depends only on txtResult. For example, a valid layer with an empty result enables the
        ' expression controls but keeps Finish disabled and shows a prompt.
        Dim inputLayer As String = cmbLay.Text

        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            cmdExpression.Enabled = False
            txtExpression.Enabled = False

            Return
        End If 'проверили, что выбрали входной слой
        Dim exist As Boolean
        exist = App.PathValidator.IsValidPath(inputLayer, "")
        If exist = False Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            cmdExpression.Enabled = False
            txtExpression.Enabled = False
            Return
        End If

        'первоначальная загрузка условия SQL в форму
        Dim labelText As String = App.StringTable.Lookup(1913) & App.LayerService.GetLayerName(inputLayer) & App.StringTable.Lookup(18441)
        Me.labSQLStart.Text = labelText
        cmdExpression.Enabled = True
        txtExpression.Enabled = True

        Dim outputLayer As String = txtResult.Text
        If Trim(outputLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Вызов формы выбора SQL выражения
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdExpression_Click(sender As Object, e As System.EventArgs) Handles cmdExpression.Click
        ' The query builder receives the current input layer text and is placed over the wizard.
        Dim SelectBuilder As New App.QueryBuilderForm(cmbLay.Text)
        SelectBuilder.StartPosition = FormStartPosition.Manual
        SelectBuilder.Left = Me.Left
        SelectBuilder.Top = Me.Top

        Dim sql As String = SelectBuilder.getExpressionSql
        ' A blank or whitespace-only expression leaves the current txtExpression text as it was.
        If Trim(sql).Length > 0 Then
            txtExpression.Text = sql
        End If

    End Sub
End Class
