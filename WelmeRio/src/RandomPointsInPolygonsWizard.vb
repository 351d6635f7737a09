' Drives a form that generates random points inside polygon layers. The constructor shows the help
' page and fills the input list with layers. The two picker buttons add an input layer or choose
' an output path, and Finish collects the parameters and runs the generation through CYVOVOOutRun.
' Changes to the layer, output, count and distance controls all call CheckEnabled, which keeps
' Finish disabled with a message until the required inputs pass. Each change of the input layer
' text clears and refills the three field lists through CheckLayer. Both pickers write the chosen
' location back to AppGlobals.Settings as the next start path.
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class RandomPointsInPolygonsWizard

    ''' <summary>
    ''' Joined by plain concatenation, so the help path is well formed only if the workspace
    ''' directory path already ends with a separator.
    ''' </summary>
    Dim HelpDir As String = App.AppContext.Workspace.Info.DirectoryPath + "help\ru\"

    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers in Fill_Matrix; it only ever holds Polygon.
    ''' </summary>
    Dim layTypes As List(Of GeoCore.GeoType)

    Sub New()
        InitializeComponent()
        Dim helpFileName As String = "file:///" + HelpDir + "Генератор_случайных_точек_в_полигонах.htm"
        helpBrowser.Navigate(helpFileName)

        ' Must be built before Fill_Matrix runs below, because Fill_Matrix reads it.
        layTypes = New List(Of GeoCore.GeoType)
        layTypes.Add(GeoType.Polygon)

        labMessage.Text = ""

        Fill_Matrix()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dlgOpen As New ValbeLix
            Dim inPath As String = AppGlobals.Settings.inputDialogPath
            dlgOpen.SetPath(inPath)
            ' The dialog offers only items whose geometry type is Polygon, through IsPoligon.
            dlgOpen.Filter = AddressOf IsPoligon

            dlgOpen.ShowDialog()

            Dim spIt As GeoFileItem = dlgOpen.GeoFileItem
            ' A cancelled dialog returns Nothing and leaves the list and settings unchanged.
            If spIt Is Nothing Then Return

            Dim layName As String = spIt.FullFeatureName

            ' For a geodatabase the full file name is remembered as the next start path, for other
            ' sources only the directory.
            If spIt.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = spIt.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(spIt.FullFileName)
            End If

            ' The name is appended without a duplicate check, so picking the same layer twice
            ' lists it twice. Selecting the new last index sets cmbLay.Text, which already
            ' triggers CheckLayer and CheckEnabled through cmbLay_TextChanged.
            cmbLay.Items.Add(layName)
            Dim j As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = j

            CheckEnabled()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Function IsPoligon(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon
    End Function

    ''' <summary>
    ''' Output filter: only Shapefile and FileGDB targets can be chosen.
    ''' </summary>
    Private Function CanEdit(ByVal item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Shapefile Or item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim res As MsgBoxResult

            Dim inLayName = cmbLay.Text
            ' No output can be chosen until an input layer is named; the message result is
            ' ignored.
            If inLayName = String.Empty Then
                res = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Return
            End If

            ' получим выходной пусть
            Dim dlgSave As New ValbeLix
            Dim path As String = AppGlobals.Settings.outputDialogPath
            dlgSave.SetPath(path)
            dlgSave.Filter = AddressOf CanEdit

            ' Save returns Nothing on cancel, which leads to an empty output name below.
            Dim spIt As GeoFileItem = dlgSave.Save

            Dim outLayName As String
            If Not spIt Is Nothing Then
                If spIt.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output name is the file name, a separator from the string table,
                    ' then the layer name.
                    outLayName = spIt.FullFileName + StringTable.Lookup(5310) + spIt.LayerName
                    AppGlobals.Settings.outputDialogPath = spIt.FullFileName
                Else
                    outLayName = spIt.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(spIt.FullFileName)
                End If
                ' An invalid path is passed on unchanged. Only a valid path that fails
                ' IsLayerFileValid is reported and then blanked.
                Dim sts As Boolean = PathValidator.IsValidPath(outLayName, StringTable.Lookup(1586))
                If sts Then
                    Dim isEd As Boolean = LayerService.IsLayerFileValid(outLayName)
                    If Not isEd Then
                        res = MsgBox(StringTable.Lookup(45431) + outLayName)
                        outLayName = String.Empty
                    End If
                End If

            Else
                outLayName = String.Empty
            End If

            ' Setting txtResult.Text fires txtResult_TextChanged, so CheckEnabled runs both there
            ' and in the explicit call below.
            Dim resultLayerName As String = LayerService.BuildResultPath(outLayName)
            txtResult.Text = resultLayerName

            CheckEnabled()
        Catch ex As Exception
            ' Blanking the result box on error makes CheckEnabled disable Finish through the
            ' TextChanged handler.
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' Created before any check, so it exists even on the early-exit path where it goes unused.
        Dim cyvoVo As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim inLayName = cmbLay.Text
        Dim outLayName = txtResult.Text

        Dim dErrMsg As String = String.Empty
        ' On failure CheckLayerSelection fills dErrMsg, which is shown in the shared result dialog
        ' instead of running the tool.
        Dim sCheckParam As Boolean = InputValidator.CheckLayerSelection(inLayName, dErrMsg, "")
        If Not sCheckParam Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = dErrMsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()

            ' The form closes and disposes itself on both exits, so it cannot be reused after
            ' Finish.
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim numPts As Integer
        Dim numField As String
        ' The count comes either from a field or from a fixed number. Field mode passes numPts 0
        ' with the field name, for example ("", field "CNT") gives 0 and "CNT". Fixed mode passes
        ' the number with an empty field name, for example "25" gives 25 and "".
        If chkNumField.Checked Then
            numField = cmbNumPointsField.Text
            numPts = 0
        Else
            ' CheckEnabled enables Finish only when this text parses as an Integer above zero.
            numPts = Convert.ToInt32(Trim(txtNumPoints.Text))
            numField = String.Empty
        End If

        Dim MinDistBetween As Double
        ' Non-numeric or empty text falls back to 0. For example, "" gives 0 and "150" gives
        ' 150.0, parsed with the current culture.
        If IsNumeric(txtMinDistBetween.Text) Then
            MinDistBetween = Convert.ToDouble(txtMinDistBetween.Text)
        Else
            MinDistBetween = 0
        End If

        Dim MinDist As Double
        If IsNumeric(txtMinDist.Text) Then
            MinDist = Convert.ToDouble(txtMinDist.Text)
        Else
            MinDist = 0
        End If

        ' Either field name may be an empty string when nothing is selected; it is passed on as
        ' is.
        Dim betweenField = cmbBetweenField.Text
        Dim boundaryField = cmbBoundaryField.Text

        Dim res As Integer = cyvoVo.RandomPointsInPolygons(inLayName, outLayName, numPts, numField, MinDistBetween, MinDist, betweenField, boundaryField)
        ' A return of 0 counts as success and stores the output path. Any other value clears
        ' ResultStore.ResultPath.
        If res = 0 Then
            ResultStore.SaveResultPath(outLayName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The shared result dialog is placed at this form's position and given the same owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckLayer()
        CheckEnabled()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckEnabled()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, and the first failure sets its message, disables Finish and
    ''' returns. Finish is enabled only when every check passes. The distance boxes and the between
    ''' and boundary fields are not checked.
    ''' </summary>
    Private Sub CheckEnabled()
        ' Готов к работе аргументы:
        ' 1. слой инструментов. Обязательный. Должен быть выбран.
        ' 1.5 имя выходного слоя. Обязательный. Должен быть выбран.
        ' 2. максимальное количество точек в полигоне. Обязательный. Должен быть больше нуля.

        Dim layerNamelayerName As String = cmbLay.Text
        Dim t As String = Trim(layerNamelayerName)
        If t.Length = 0 Then
            labMessage.Text = "Выберите слой"
            cmdFinish.Enabled = False
            Return
        End If

        ' The input name goes through the same PathValidator call used for the output path.
        If Not PathValidator.IsValidPath(layerNamelayerName, StringTable.Lookup(1586)) Then
            labMessage.Text = "Выберите слой"
            cmdFinish.Enabled = False
            Return
        End If

        ' Both unit labels show the input layer's linear units and are refreshed on every check,
        ' so they follow the current layer.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layerNamelayerName)
        lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(layerNamelayerName)

        Dim outLayer = txtResult.Text
        t = Trim(outLayer)
        If t.Length = 0 Then
            labMessage.Text = "Выберите выходной слой"
            cmdFinish.Enabled = False
            Return
        End If

        ' In field mode only a non-blank field name is needed; its values are not inspected.
        If chkNumField.Checked Then
            t = Trim(cmbNumPointsField.Text)
            If t.Length = 0 Then
                labMessage.Text = "Выберите поле для максимального количества точек"
                cmdFinish.Enabled = False
                Return
            End If
        Else
            Dim a As Double
            Dim n As Integer
            ' Worked cases: "7" passes, "0" gives a = 0 and is blocked, "3.5" gives a = 3.5 but
            ' fails Integer.TryParse and is blocked, and "abc" fails IsNumeric.
            If IsNumeric(Trim(txtNumPoints.Text)) Then
                a = Convert.ToDouble(Trim(txtNumPoints.Text))
                ' A parsed value of 0 or less, or text that is no Integer (a fraction or one
                ' above the Integer range), blocks Finish, as does non-numeric text.
                If a <= 0 OrElse Not Integer.TryParse(Trim(txtNumPoints.Text), n) Then
                    labMessage.Text = "Укажите целое число больше нуля для максимального количества точек"
                    cmdFinish.Enabled = False
                    Return
                End If
            Else
                labMessage.Text = "Укажите целое число больше нуля для максимального количества точек"
                cmdFinish.Enabled = False
                Return
            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbNumPointsField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumPointsField.SelectedIndexChanged

    End Sub

    Private Sub cmbNumPointsField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Handles both TextChanged and SelectedIndexChanged, so picking or typing a field rechecks the
    ''' form.
    ''' </summary>
    Private Sub cmbNumPointsField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumPointsField.TextChanged, cmbNumPointsField.SelectedIndexChanged
        CheckEnabled()
    End Sub

    Private Sub FieldSelection_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckEnabled()
    End Sub

    Private Sub Fill_Matrix()
        ' The collection returned by LoadLayers is 1-based, hence the loop from 1 to Count.
        Dim listL As Collection = New Collection
        Try
            listL = LayerService.LoadLayers(layTypes)

            ' A Nothing or empty result leaves the input list empty without an error.
            If listL Is Nothing Then Return
            If listL.Count <= 0 Then Return

            Dim i As Integer
            For i = 1 To listL.Count
                cmbLay.Items.Add(listL.Item(i))
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs on every change of the layer text, so typing a name clears and reloads all three field
    ''' lists at each keystroke. Empty text returns early and keeps the previous lists.
    ''' </summary>
    Private Sub CheckLayer()
        Dim layerNamelayerName As String = cmbLay.Text
        If layerNamelayerName.Length = 0 Then Return

        cmbNumPointsField.Items.Clear()
        cmbNumPointsField.Text = ""
        cmbBetweenField.Items.Clear()
        cmbBetweenField.Text = ""
        cmbBoundaryField.Items.Clear()
        cmbBoundaryField.Text = ""

        ' The same field-name list fills all three combos. A Nothing result leaves them cleared
        ' and empty.
        Dim lfields As List(Of String) = FieldService.GetFieldNamesList(layerNamelayerName, StringTable.Lookup(8183), False)
        If lfields Is Nothing Then Return

        Dim dIn As Integer
        For Each fnm As String In lfields
            dIn = cmbNumPointsField.Items.Add(fnm)
            dIn = cmbBoundaryField.Items.Add(fnm)
            dIn = cmbBetweenField.Items.Add(fnm)
        Next

    End Sub

    ''' <summary>
    ''' Only visibility is switched, and both inputs keep their values. cmdFinish_Click reads
    ''' whichever one chkNumField selects.
    ''' </summary>
    Private Sub chkNumField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumField.CheckedChanged
        If chkNumField.Checked Then
            txtNumPoints.Visible = False
            cmbNumPointsField.Visible = True
        Else
            txtNumPoints.Visible = True
            cmbNumPointsField.Visible = False
        End If

        CheckEnabled()
    End Sub

    Private Sub txtNumPoints_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumPoints.KeyPress

        Dim txtB As TextBox = CType(sender, TextBox)
        Dim s As Char = e.KeyChar
        ' A True result from FilterIntegerKeyChar marks the key as handled, which keeps it out of
        ' the count box.
        e.Handled = NativeMethods.FilterIntegerKeyChar(txtB, s)

    End Sub

    Private Sub txtNumPoints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumPoints.TextChanged
        CheckEnabled()
    End Sub

    ''' <summary>
    ''' Shared by both distance boxes; FilterKeyChar's result decides whether each key is dropped.
    ''' </summary>
    Private Sub txtMinDist_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinDist.KeyPress, txtMinDistBetween.KeyPress

        Dim txtB As TextBox = CType(sender, TextBox)
        Dim s As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(txtB, s, False)

    End Sub

    ''' <summary>
    ''' Rechecking here also refreshes the unit labels through CheckEnabled.
    ''' </summary>
    Private Sub txtMinDist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinDist.TextChanged, txtMinDistBetween.TextChanged
        CheckEnabled()
    End Sub

End Class
