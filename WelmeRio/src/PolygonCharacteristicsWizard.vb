' Collects a polygon input layer, an output path and calculation options, checks them as the user
' edits, and runs a polygon characteristics calculation. The constructor loads a help page, fills
' the option combo and preloads the polygon layers already known to LayerService. The browse
' buttons add a layer to the list or set the result path, and each remembers its last folder in
' AppGlobals.Settings. Every edit of the layer or result text goes through CheckInput, which gates
' the Finish button. Finish reads the controls, runs the calculation, records the result path on
' success, shows the shared result dialog and closes the form.
Imports App

Public Class PolygonCharacteristicsWizard
    Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim strCommad As String = StringTable.Lookup(26263) + strFile + StringTable.Lookup(100154)
        ' strFile is usable here because field initializers run before the statements of Sub New.
        helpBrowser.Navigate(strCommad)
        'отбираем только интенсивности потоков
        types = New List(Of GeoCore.GeoType)
        ' Polygon is the only geometry type, so SetListLayers offers only polygon layers.
        types.Add(GeoCore.GeoType.Polygon)

        labMessage.Text = String.Empty

        ' The return values of Add are not used; i is only overwritten.
        Dim i As Integer = cmbLin.Items.Add(StringTable.Lookup(13307))
        i = cmbLin.Items.Add(StringTable.Lookup(13313))
        i = cmbLin.Items.Add(StringTable.Lookup(13316))
        i = cmbLin.Items.Add(StringTable.Lookup(13301))
        i = cmbLin.Items.Add(StringTable.Lookup(13310))

        ' The first option added above is the default choice.
        cmbLin.Text = StringTable.Lookup(13307)

        'список слоев
        SetListLayers()

    End Sub

    Private strFile As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    Private types As List(Of GeoCore.GeoType)


    ''' <summary>
    ''' Browses for one polygon layer, adds it to the layer list and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layName As String
            Dim objItem As GeoCore.GeoFileItem

            Dim fDlg As New GeoCore.Tools.ValbeLix
            Dim f As String = AppGlobals.Settings.inputDialogPath
            fDlg.SetPath(f)

            'отбираем только интенсивности потоков
            fDlg.Filter = AddressOf flt
            fDlg.ShowDialog() 'show dialog getting file
            objItem = fDlg.GeoFileItem

            ' A cancelled dialog leaves GeoFileItem as Nothing, so the list and the saved path
            ' stay unchanged.
            If objItem Is Nothing Then Exit Sub

            layName = objItem.FullFeatureName
            ' A FileGDB entry is stored as the whole FullFileName, so the next dialog opens inside
            ' the database; other types store only the folder.
            If objItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = objItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(objItem.FullFileName)
            End If

            ' Picking the same layer again adds a second entry; Count - 1 always selects the entry
            ' just added.
            cmbLay.Items.Add(layName)
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index

            ' Re-checks the inputs after the selection change.
            CheckInput()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Function flt(ByVal itemF As GeoCore.Tools.FileItem) As Boolean
        Return (itemF.GeoItem.GeoType = GeoCore.GeoType.Polygon)
    End Function
    ''' <summary>
    ''' Limits the save dialog to FileGDB and Raster items.
    ''' </summary>
    Private Function flt2(ByVal itemF As GeoCore.Tools.FileItem) As Boolean
        Return (itemF.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or itemF.GeoItem.FileType = GeoCore.GeoFileType.Raster)
    End Function

    Private Sub cmdInputResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' Only an exactly empty text blocks browsing; text of spaces gets through here and is
            ' rejected later by CheckInput.
            If cmbLay.Text = String.Empty Then
                Dim resMsg As MsgBoxResult
                resMsg = MsgBox("Не задан исходный слой", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim str As String
            Dim res1, isTab As Boolean
            Dim objItem As GeoCore.GeoFileItem

            Dim fd As New GeoCore.Tools.ValbeLix
            Dim f As String = AppGlobals.Settings.outputDialogPath
            fd.SetPath(f)

            fd.Filter = AddressOf flt2
            objItem = fd.Save()

            If objItem IsNot Nothing Then
                ' A FileGDB target is joined from the database path, a separator string and the
                ' layer name; other targets use the file path alone.
                If objItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    str = objItem.FullFileName + StringTable.Lookup(5310) + objItem.LayerName

                    AppGlobals.Settings.outputDialogPath = objItem.FullFileName
                Else
                    str = objItem.FullFileName

                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(objItem.FullFileName)
                End If
                ' The layer-file check runs only when the path passes IsValidPath; when it fails,
                ' the message is shown and the path is cleared.
                isTab = PathValidator.IsValidPath(str, StringTable.Lookup(1586))
                If isTab = True Then
                    'результ существует?
                    res1 = LayerService.IsLayerFileValid(str)
                    If res1 = False Then
                        MsgBox(StringTable.Lookup(45431) + str)
                        str = String.Empty
                    End If
                End If
            Else
                str = String.Empty
            End If
            ' BuildResultPath is called even on cancel or rejection, with an empty string in that
            ' case.
            Dim outname As String = LayerService.BuildResultPath(str)

            Me.txtResult.Text = outname
            CheckInput()

        Catch ex As Exception
            Dim msgr As MsgBoxResult
            msgr = MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Const arg As String = "PLC"

        Dim CYVOVO As New AlneRix.CYVOVOOutRun(True, arg)

        Dim objName, outName As String
        Dim lin As Integer
        Dim fract As Boolean
        Dim depth As Boolean

        objName = cmbLay.Text
        outName = txtResult.Text
        ' The chosen option text is converted to an integer and passed as the lin argument.
        lin = CInt(cmbLin.Text)
        fract = chkFract.Checked
        depth = chkDepth.Checked

        Dim num As Integer
        num = CYVOVO.PolygonCharacteristics(objName, outName, depth, fract, lin)

        ' A return of 0 counts as success; any other value is reported as a failed calculation.
        If num = 0 Then
            ResultStore.SaveResultPath(outName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else 'расчет не прошел
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The result dialog opens at this form's top-left corner and shares this form's owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' ShowDialog is modal, so the wizard closes and is disposed only after the result dialog
        ' is dismissed.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub Exit_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()


    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        CheckInput()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckInput()
    End Sub

    ''' <summary>
    ''' Stops at the first failing check, so labMessage shows one message and Finish is disabled;
    ''' only when every check passes is the message cleared and Finish enabled.
    ''' </summary>
    Private Sub CheckInput()
        Dim objName As String
        Dim outName As String
        Dim trimName As String
        Dim res As Boolean
        'входной
        objName = cmbLay.Text
        'проверка слоя
        'заполнено ли поле
        trimName = Trim(objName)
        ' Trim makes a name of only spaces count as empty.
        If trimName.Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'слой есть?
        res = PathValidator.IsValidPath(objName, StringTable.Lookup(1586))
        ' The untrimmed text is validated, so surrounding spaces reach IsValidPath.
        If res = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'выходной 
        outName = Me.txtResult.Text
        'проверка
        'задано ли имя
        trimName = Trim(outName)
        ' The output name is only checked for being filled, not validated as a path.
        If trimName.Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = String.Empty
        cmdFinish.Enabled = True
    End Sub

    Private Sub upDepthStart_ValueChanged(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub LinDepthStart_ValueChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub cmdInputResult_TextChanged(sender As Object, e As EventArgs)
        CheckInput()
    End Sub

    Private Sub cmbLin_TextChanged(sender As Object, e As EventArgs)
        CheckInput()
    End Sub

    Private Sub SetListLayers()
        Dim listLayers As New Collection
        Try
            'отбираем только интенсивности потоков
            listLayers = LayerService.LoadLayers(types)
            If Not listLayers Is Nothing Then
                If listLayers.Count > 0 Then
                    ' A VB Collection is indexed from 1, so the loop runs 1 To Count.
                    For i As Integer = 1 To listLayers.Count
                        cmbLay.Items.Add(listLayers.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtAngleAzimOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim obj As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to the filter's result suppresses the key when FilterKeyChar returns
        ' True.
        e.Handled = NativeMethods.FilterKeyChar(obj, c, False)
    End Sub

    Private Sub cmbLin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckInput()
    End Sub
End Class
