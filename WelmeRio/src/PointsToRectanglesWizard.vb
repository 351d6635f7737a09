' A WinForms wizard that turns a point layer into rectangles: the user picks a point input layer
' and an output file, and gives width, length and angle either as a typed number or as a field of
' the layer, plus a location option. The constructor loads the help page and the point layers into
' cmbLay. Choosing a layer refills the three field combos. Every text, selection or checkbox
' change runs checkParam, which alone enables cmdFinish. cmdFinish reads the controls, calls
' PointsToRectangles, reports the outcome in the shared ResultDialog, then closes and disposes the
' wizard.
Imports App

Public Class PointsToRectanglesWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is ready when the help
    ''' address is built; it is used nowhere else here.
    ''' </summary>
    Private m_TransportPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' The geometry types passed to LayerService.LoadLayers; it holds only Point, so cmbLay is
    ''' pre-filled with point layers.
    ''' </summary>
    Private gpTypes As List(Of GeoCore.GeoType)
#Region "Форма"
    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim helpFileName As String
        ' The help address is a table prefix, the workspace path and a table suffix, shown in the
        ' embedded browser.
        helpFileName = StringTable.Lookup(26263) & m_TransportPath & StringTable.Lookup(91237)
        helpBrowser.Navigate(helpFileName)

        gpTypes = New List(Of GeoCore.GeoType)
        gpTypes.Add(GeoCore.GeoType.Point)
        labMessage.Text = ""

        ' getLayers only adds items and selects none, so cmbLay.Text stays empty and Finish stays
        ' disabled until a layer is chosen.
        getLayers()
    End Sub
#End Region

#Region "Общие"

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Dim geoName As String
        Dim file As GeoCore.GeoFileItem
        Try

            'Update the settings for the inputScratchPath
            Dim fd As New GeoCore.Tools.ValbeLix
            Dim curPath As String
            curPath = AppGlobals.Settings.inputDialogPath
            ' The dialog opens at the last remembered input location, which is updated below after
            ' a successful pick.
            fd.SetPath(curPath)
            fd.Filter = AddressOf FilterLayers
            Dim res As DialogResult
            res = fd.ShowDialog()
            file = fd.GeoFileItem
            ' Cancelling leaves GeoFileItem as Nothing, and the form is left unchanged.
            If file Is Nothing Then Exit Sub
            geoName = file.FullFeatureName
            ' For MapInfo the full file name is remembered; for other types only the containing
            ' directory is.
            If file.FileType = GeoCore.GeoFileType.MapInfo Then
                AppGlobals.Settings.inputDialogPath = file.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(file.FullFileName)
            End If
            Dim selAdd As Integer
            ' The picked name is appended as a new entry and selected. Changing the selection
            ' changes cmbLay.Text, which fires cmbLay_TextChanged and refills the field combos.
            selAdd = cmbLay.Items.Add(geoName)
            Dim selInd As Integer
            selInd = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = selInd

            checkParam()

        Catch ex As Exception
            Dim res As MsgBoxResult
            res = MsgBox(ex.Message)
        End Try

    End Sub

    Private Function FilterLayers(ByVal file As GeoCore.Tools.FileItem) As Boolean
        ' Only point layers can be picked as input, matching the single type in gpTypes.
        Return file.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    Private Function FilterOutput(ByVal file As GeoCore.Tools.FileItem) As Boolean
        Return (file.GeoItem.FileType = GeoCore.GeoFileType.MapInfo) Or (file.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Asks for the output file and places the resulting path in txtResult. Setting that text fires
    ''' txtResult_TextChanged, so checkParam runs there as well as at the end.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An input layer is required before an output can be chosen.
            If cmbLay.Text = String.Empty Then
                MsgBox("Input layer is empty", , "Warning")
                Exit Sub
            End If
            'Update the settings for the inputScratchPath
            Dim fd As New GeoCore.Tools.ValbeLix
            Dim curPath As String
            curPath = AppGlobals.Settings.outputDialogPath
            fd.SetPath(curPath)
            fd.Filter = AddressOf FilterOutput
            Dim out As GeoCore.GeoFileItem
            ' Save returns Nothing on cancel, which leads to an empty tmpFileName.
            out = fd.Save()
            Dim tmpFileName As String
            If Not out Is Nothing Then
                If out.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For geodatabase output the layer name is appended to the file name, and that
                    ' combined name is what gets validated.
                    tmpFileName = out.FullFileName & StringTable.Lookup(5310) & out.LayerName
                    AppGlobals.Settings.outputDialogPath = out.FullFileName
                Else
                    tmpFileName = out.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(out.FullFileName)
                End If
                ' Only when PathValidator accepts the name must LayerService.IsLayerFileValid also
                ' pass; if it does not, a message is shown and the name is cleared.
                Dim en As Boolean = PathValidator.IsValidPath(tmpFileName, StringTable.Lookup(1586))
                Dim en1 As Boolean = False
                If en Then
                    en1 = LayerService.IsLayerFileValid(tmpFileName)
                    If Not en1 Then
                        Dim res1 As MsgBoxResult
                        res1 = MsgBox("Cannot delete" & " " & tmpFileName)
                        tmpFileName = String.Empty
                    End If
                End If
            Else
                tmpFileName = String.Empty
            End If
            Dim shName As String
            ' BuildResultPath also receives an empty name on cancel or rejection; an empty result
            ' keeps Finish disabled through checkParam.
            shName = LayerService.BuildResultPath(tmpFileName)
            txtResult.Text = shName
            checkParam()
        Catch ex As Exception
            ' Clearing txtResult on error also disables Finish through the TextChanged handler.
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub
#End Region

#Region "WizardControl"

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' The generator is created before the layer check, even on the path that ends without
        ' running it.
        Dim gen As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inLayer As String
        Dim outLayer As String
        inLayer = cmbLay.Text
        outLayer = txtResult.Text
        Dim ss As String = ""
        ' On failure CheckLayerSelection fills ss with the text shown in ResultDialog, and the
        ' wizard closes without running.
        If Not InputValidator.CheckLayerSelection(inLayer, ss, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = ss
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Dispose()
            Exit Sub
        Else
            Dim wWid As String
            Dim wWidCh As String

            Dim dWid As Double
            Dim dWidCh As Double
            Dim dAngle As Double
            Dim dAngleCh As String
            Dim loc As String
            ' Each of width and length sends exactly one of a field name or a number to the
            ' generator. Checked sends the field and 0; unchecked sends the parsed number and an
            ' empty name. For example, width unchecked with "12.5" gives dWidCh = 12.5 and wWidCh
            ' = "". Width goes into the *Ch pair and length into dWid/wWid.
            If chkWidth.Checked Then
                wWidCh = cmbWidth.Text
                dWidCh = 0
            Else
                ' No IsNumeric guard here: Finish is enabled only after checkParam has required a
                ' numeric value above 0.
                dWidCh = Convert.ToDouble(Trim(txtWidth.Text))
                wWidCh = String.Empty
            End If

            If chkLength.Checked Then
                wWid = cmbLength.Text
                dWid = 0
            Else
                dWid = Convert.ToDouble(Trim(txtLength.Text))
                wWid = String.Empty
            End If

            If chkAngle.Checked Then
                dAngleCh = cmbAngle.Text
                dAngle = 0
            Else
                ' checkParam does not check the angle, so empty or non-numeric text falls back to
                ' 0 here.
                If IsNumeric(Trim(txtAngle.Text)) Then
                    dAngle = Convert.ToDouble(Trim(txtAngle.Text))
                Else
                    dAngle = 0
                End If
                dAngleCh = String.Empty
            End If

            loc = String.Empty
            ' The location is the caption of the first checked option, tested in order 0 to 4; if
            ' none is checked, an empty string is passed.
            If LocationOption0.Checked Then
                loc = LocationOption0.Text
            ElseIf LocationOption1.Checked Then
                loc = LocationOption1.Text
            ElseIf LocationOption2.Checked Then
                loc = LocationOption2.Text
            ElseIf LocationOption3.Checked Then
                loc = LocationOption3.Text
            ElseIf LocationOption4.Checked Then
                loc = LocationOption4.Text
            End If
            Dim res As Integer
            res = gen.PointsToRectangles(inLayer, outLayer, loc, dWidCh, wWidCh, dWid, wWid, dAngle, dAngleCh)
            ' A return of 0 is treated as success, and the output path is saved in ResultStore;
            ' any other value clears ResultPath and shows the failure text.
            If res = 0 Then
                ResultStore.SaveResultPath(outLayer)
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
            Else
                ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
            End If
            ' The modal result dialog opens at the wizard's top-left corner and is owned by the
            ' wizard's owner; after it closes, the wizard is closed and disposed.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            Dim dResCommon As DialogResult
            dResCommon = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Dispose()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Closes the wizard without running anything or saving state.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region

#Region "Layers"
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Fires both on typing and on selection, so the field combos always match the current layer
    ''' text before validation.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        getLayerFields()
        checkParam()
    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkParam()
    End Sub
    'Мои
    Private Sub checkParam()
        ' The checks run in a fixed order; the first failure writes labMessage, disables Finish
        ' and returns. Only when all pass is the message cleared and Finish enabled. The angle is
        ' never checked.
        Dim inL As String
        Dim sp As String
        Dim lW As Double
        Dim lL As Double
        inL = cmbLay.Text
        If Trim(inL).Length = 0 Then
            labMessage.Text = "Enter name of input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(inL, StringTable.Lookup(1586)) Then
            labMessage.Text = "The input layer does not exist"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The unit labels are refreshed only once the input path has passed validation.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inL)
        lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(inL)

        sp = txtResult.Text
        If Trim(sp).Length = 0 Then
            labMessage.Text = "Enter the distance between grid lines"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Проверка на правильность ввода ширины
        If chkWidth.Checked Then
            ' In field mode only a non-empty field name is needed. In number mode the value must
            ' be numeric and above 0: "0" fails the range test, and "abc" fails IsNumeric with the
            ' same message.
            If Trim(cmbWidth.Text).Length = 0 Then
                labMessage.Text = "Enter the width"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(Trim(txtWidth.Text)) Then
                lW = Convert.ToDouble(Trim(txtWidth.Text))
                If lW <= 0 Then
                    labMessage.Text = "Width must be more than 0"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Width must be more than 0"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        'Проверка на правильность ввода длины
        If chkLength.Checked Then
            ' The length follows the same rules as the width.
            If Trim(cmbLength.Text).Length = 0 Then
                labMessage.Text = "Enter the length"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(Trim(txtLength.Text)) Then
                lL = Convert.ToDouble(Trim(txtLength.Text))
                If lL <= 0 Then
                    labMessage.Text = "Length must be more than 0"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Length must be more than 0"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub cmbAngle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAngle.SelectedIndexChanged
    End Sub
    Private Sub cmbLength_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLength.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Wired to both events, so picking from the list and typing both revalidate.
    ''' </summary>
    Private Sub cmbLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLength.TextChanged, cmbLength.SelectedIndexChanged
        checkParam()
    End Sub
    ''' <summary>
    ''' Revalidates even though the angle itself is not checked.
    ''' </summary>
    Private Sub cmbAngle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAngle.TextChanged
        checkParam()
    End Sub
    Private Sub cmbWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWidth.TextChanged, cmbWidth.SelectedIndexChanged
        checkParam()
    End Sub

    ''' <summary>
    ''' The Collection is 1-based, hence the loop from 1 to cnt. Any error is swallowed, leaving
    ''' whatever items were already added.
    ''' </summary>
    Private Sub getLayers()
        Dim layArr As New Collection
        Dim i As Integer
        Dim cnt As Integer
        Dim itemIndex As Integer
        Try
            layArr = LayerService.LoadLayers(gpTypes)
            If layArr Is Nothing Then Exit Sub
            cnt = layArr.Count
            If cnt <= 0 Then Exit Sub
            For i = 1 To cnt
                itemIndex = cmbLay.Items.Add(layArr(i))
            Next
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The three field combos and their text are cleared first, so fields from the previous layer
    ''' never remain. If no list comes back, they stay empty.
    ''' </summary>
    Private Sub getLayerFields()
        Dim strLayer As String
        Dim geoFields As List(Of String)
        Dim gs As String
        strLayer = cmbLay.Text
        If strLayer.Length = 0 Then Exit Sub
        Dim filInd As Integer
        cmbLength.Items.Clear()
        cmbAngle.Items.Clear()
        cmbWidth.Items.Clear()
        cmbLength.Text = ""
        cmbAngle.Text = ""
        cmbWidth.Text = ""
        geoFields = FieldService.GetFieldNamesList(strLayer, StringTable.Lookup(8183), False)
        If geoFields Is Nothing Then Exit Sub
        ' The same field names fill the length, angle and width combos.
        For Each gs In geoFields
            cmbLength.Items.Add(gs)
            filInd = cmbAngle.Items.Add(gs)
            cmbWidth.Items.Add(gs)
        Next
    End Sub

    ''' <summary>
    ''' One handler serves all three checkboxes and resets the visibility of all three pairs:
    ''' checked shows the field combo, unchecked shows the number textbox.
    ''' </summary>
    Private Sub chkAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAngle.CheckedChanged, chkLength.CheckedChanged, chkWidth.CheckedChanged
        If chkLength.Checked Then
            txtLength.Visible = False
            cmbLength.Visible = True
        Else
            txtLength.Visible = True
            cmbLength.Visible = False
        End If
        If chkAngle.Checked Then
            txtAngle.Visible = False
            cmbAngle.Visible = True
        Else
            txtAngle.Visible = True
            cmbAngle.Visible = False
        End If
        If chkWidth.Checked Then
            txtWidth.Visible = False
            cmbWidth.Visible = True
        Else
            txtWidth.Visible = True
            cmbWidth.Visible = False
        End If
        checkParam()
    End Sub
#End Region

    ''' <summary>
    ''' Shared by the three number boxes; when FilterKeyChar returns True, e.Handled is set and the
    ''' keystroke is dropped.
    ''' </summary>
    Private Sub txtLength_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress, txtAngle.KeyPress, txtWidth.KeyPress
        Dim tb As TextBox = sender
        Dim ch As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, ch, False)
    End Sub

    ''' <summary>
    ''' Shared by the three number boxes so that any edit revalidates the form.
    ''' </summary>
    Private Sub txtLength_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLength.TextChanged, txtAngle.TextChanged, txtWidth.TextChanged
        checkParam()
    End Sub
End Class
