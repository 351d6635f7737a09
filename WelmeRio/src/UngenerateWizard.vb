''' <summary>
''' Wizard form that writes a chosen geographic layer to a text file, using a delimiter, a
''' precision, and options for attributes and envelopes. The constructor loads the help page, fills
''' the delimiter list and the layer combo, and the layer combo can also be extended through a
''' layer-picker dialog. Every change to the layer or result path runs ValidateInput, which enables
''' Finish only when both are set and the layer passes the path check. Finish passes the control
''' values to Ungenerate, shows the shared result dialog, and then closes and disposes the wizard.
''' </summary>
Public Class UngenerateWizard

#Region "--   Variables   --"

    ''' <summary>
    ''' Evaluated when the instance is created, so the workspace directory must already be available
    ''' then; the help page is loaded from this folder.
    ''' </summary>
    Dim strHTML_Path As String = App.AppContext.Workspace.Info.DirectoryPath & "\FilesW\"

    ''' <summary>
    ''' Layer kinds requested from LoadLayers in InitDialog; they are the same four kinds that
    ''' FilterGeo accepts in the picker dialog.
    ''' </summary>
    Dim sGeoTypes As List(Of GeoCore.GeoType)

#End Region

#Region "--   Constructor   --"

    ''' -------------------------------------------------------------------------
    ''' 	<summary>
    ''' 	Constructor method
    ''' 	</summary>
    ''' -------------------------------------------------------------------------
    Public Sub New()

        ' Этот вызов является обязательным для конструктора
        InitializeComponent()

        ' Добавляем панель с закладками для вызова помощи
        ' Тип выводимой информации - HTML
        Dim strPath As String = "file:///" & strHTML_Path & "UngenerateWizard.Help.htm"
        helpBrowser.Navigate(strPath)

        ' The list must be filled before InitDialog runs, otherwise LoadLayers would receive
        ' Nothing.
        sGeoTypes = New List(Of GeoCore.GeoType)
        With sGeoTypes
            .Add(GeoCore.GeoType.Point)
            .Add(GeoCore.GeoType.Polyline)
            .Add(GeoCore.GeoType.Polygon)
            .Add(GeoCore.GeoType.Raster)
        End With

        labMessage.Text = ""
        Dim aInd, bInd, cInd As Integer

        aInd = cmbDelimiter.Items.Add("Space")
        bInd = cmbDelimiter.Items.Add("Tab")
        cInd = cmbDelimiter.Items.Add("Coma")
        ' The displayed word itself ("Space", "Tab" or "Coma") is what OnClickFinish later passes
        ' as the delimiter.
        cmbDelimiter.Text = "Space"

        InitDialog()
    End Sub

#End Region

#Region "--   Вызов формы выбора слоя   --"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Вызов формы выбора слоя
    ''' </summary>
    ''' <param name="sender"> Объект, инициировавший событие </param>
    ''' <param name="e"> Аргумент события </param>
    ''' -------------------------------------------------------------------------
    Private Sub OnClick_CmdInpLayer(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try
            Dim layDlg As New GeoCore.Tools.ValbeLix
            Dim dlgRes As DialogResult
            Dim sDir As String = App.AppGlobals.Settings.inputDialogPath
            Dim myFileName As String
            Dim geoFileItem As GeoCore.GeoFileItem

            '' Get latest opened path
            layDlg.SetPath(sDir)
            '' Set geographical layers filter 
            layDlg.Filter = AddressOf FilterGeo
            ' The dialog result is not examined; whether a layer was picked is judged only by
            ' GeoFileItem below.
            dlgRes = layDlg.ShowDialog()

            geoFileItem = layDlg.GeoFileItem
            ' No pick leaves both the saved path and the layer combo unchanged.
            If geoFileItem Is Nothing Then Return
            myFileName = geoFileItem.FullFeatureName

            '' Store opened path
            If geoFileItem.FileType = GeoCore.GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            '' Fill combobox with layers 
            Dim layInd, layCount As Integer
            ' Each pick is appended, so the same layer can appear more than once; selecting the
            ' last index makes the new entry current.
            layInd = cmbLay.Items.Add(myFileName)
            layCount = cmbLay.Items.Count
            cmbLay.SelectedIndex = layCount - 1

            ValidateInput()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region "--   Dialog Methods   --"

    ''' <summary>
    ''' Picker filter: accepts point, polyline, polygon and raster items, matching the kinds in
    ''' sGeoTypes.
    ''' </summary>
    Private Function FilterGeo(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoCore.GeoType.Point _
                Or fi.GeoItem.GeoType = GeoCore.GeoType.Polyline _
                Or fi.GeoItem.GeoType = GeoCore.GeoType.Polygon _
                Or fi.GeoItem.GeoType = GeoCore.GeoType.Raster
    End Function
    ''' <summary>
    ''' Accepts items whose file type is MapInfo or CSV, regardless of geometry type.
    ''' </summary>
    Private Function FilterTabDat(ByVal fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoCore.GeoFileType.MapInfo _
            Or fi.GeoItem.FileType = GeoCore.GeoFileType.CSV
    End Function

#Region "--   Вызов формы сохганения данных  (cmdResult_Click)  --"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Вызов формы сохганения данных
    ''' </summary>
    ''' <param name="sender"> Объект, инициировавший событие </param>
    ''' <param name="e"> Аргумент события </param>
    ''' -------------------------------------------------------------------------
    Private Sub OnClickResultFileDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            '' Настраиваем свойства диалогового окна 
            FileSaveDialog.Filter = "Document Files(*.txt)|*.txt|All Files(*.*)|*.*"

            FileSaveDialog.Title = "Select Txt File to Save"
            FileSaveDialog.FileName = ""
            ' Starts in the folder of the last saved result, which step 138 updates after each
            ' accepted choice.
            FileSaveDialog.InitialDirectory = App.AppGlobals.Settings.inputFilePath

            '' Выводим на экран форму диалогового окна
            If FileSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '' Если диалоговое окно завершилось кнопкой OK
                If FileSaveDialog.FileName <> String.Empty Then
                    Dim aFile As String = FileSaveDialog.FileName
                    txtResult.Text = aFile
                    App.AppGlobals.Settings.inputFilePath = IO.Path.GetDirectoryName(aFile)
                Else
                    txtResult.Text = String.Empty
                End If
            Else
                ' Cancel or an empty name clears the result box, so ValidateInput then disables
                ' Finish.
                txtResult.Text = String.Empty
            End If

            ValidateInput()

        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

#End Region

#Region "--   Разгенерация слоя   --"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Разгенерация слоя в текстовый файл
    ''' </summary>
    ''' <param name="sender"> Объект, инициировавший событие </param>
    ''' <param name="e"> Аргумент события </param>
    ''' -------------------------------------------------------------------------
    Private Sub OnClickFinish(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        '' Load and run DLL
        Dim out As New AlneRix.CYVOVOOutRun(True)

        Dim inLayer As String = cmbLay.Text
        Dim outResult As String = txtResult.Text
        Dim delimiter As String = cmbDelimiter.Text
        Dim attributes As Boolean = chkAttributes.Checked
        Dim envelopes As Boolean = chkEnvelopes.Checked

        ' The TextChanged handler keeps a numeric value between 2 and 10. Empty or non-numeric
        ' text falls back to the default 6.
        Dim iPrec As Integer = 6
        ' With "8" the precision is 8; with blank text the default 6 is kept.
        If IsNumeric(Trim(txtPrec.Text)) = True Then iPrec = CInt(Trim(txtPrec.Text))
        ' A return of 0 means success; any other value clears the stored result path before the
        ' failure text is shown.
        Dim outRes As Integer = out.Ungenerate(inLayer, outResult, delimiter, attributes, envelopes, iPrec)
        If outRes = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Dataset Ungenerated"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Ungeneration failed"
        End If
        ' Places the result dialog at the wizard's top-left corner and gives it the wizard's
        ' owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' After Dispose the wizard cannot be shown again; a new instance is needed.
        Me.Close()
        Me.Dispose()
    End Sub

#End Region

#Region "--   Закрытие формы генерации   --"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Закрытие формы генерации
    ''' </summary>
    ''' <param name="sender"> Объект, инициировавший событие </param>
    ''' <param name="e"> Аргумент события </param>
    ''' -------------------------------------------------------------------------
    Private Sub OnClickClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

#End Region

#End Region

    Private Sub OnSelChanged_Layer(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub OnTextChanged_Layer(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ValidateInput()
    End Sub

    Private Sub OnTextChanged_Result(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ValidateInput()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets the message and
    ''' disables Finish. For example, a valid layer with a blank result path gives "Result text file
    ''' not defined". Neither the delimiter nor the check boxes affect the outcome.
    ''' </summary>
    Private Sub ValidateInput()
        Dim asLay As String = cmbLay.Text

        If Trim(asLay).Length = 0 Then
            labMessage.Text = "Select Keyword"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The validation pattern comes from string table entry 1586 and is applied to the layer
        ' text, whether it was typed or picked.
        Dim sValidation As String = App.StringTable.Lookup(1586)
        If App.PathValidator.IsValidPath(asLay, sValidation) = False Then
            labMessage.Text = "Select valid Keyword"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim sResult As String = (txtResult.Text)

        If Trim(sResult).Length = 0 Then
            labMessage.Text = "Result text file not defined"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        '' Everything is OK. Enable OK button ..
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub OnSelChanged_Delimiter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnTextChanged_Delimiter(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' ValidateInput does not read the check boxes, so this only repeats the layer and result
    ''' checks.
    ''' </summary>
    Private Sub OnChanged_Attributes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateInput()
    End Sub

    Private Sub OnChanged_Envelopes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateInput()
    End Sub

#Region "--   Sub InitDialog   --"

    ''' -------------------------------------------------------------------------
    ''' 	<summary>
    ''' 	Fill Dialog with the list of available layers
    ''' 	</summary>
    ''' -------------------------------------------------------------------------
    Private Sub InitDialog()
        ' LoadLayers returns a VB Collection, which is indexed from 1; hence the loop below runs
        ' from 1 to Count.
        Dim KwCollection As New Collection

        '' Get geo layer list 
        Try
            ' Any exception here is shown in a message box, leaving the combo with whatever was
            ' added so far, possibly nothing.
            KwCollection = App.LayerService.LoadLayers(sGeoTypes)

            ' A Nothing result leaves the combo with no preloaded layers, and no message is shown.
            If KwCollection Is Nothing Then Return

            If KwCollection.Count > 0 Then
                Dim lim As Integer = KwCollection.Count
                Dim i As Integer
                For i = 1 To lim
                    cmbLay.Items.Add(KwCollection(i))
                Next i
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    Private Sub txtPrec_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtPrec.KeyPress
        Dim txExt As TextBox = CType(sender, TextBox)
        Dim cxObj As Char = e.KeyChar
        ' FilterIntegerKeyChar decides whether the key is swallowed; a True result stops the
        ' character from reaching the box.
        e.Handled = App.NativeMethods.FilterIntegerKeyChar(txExt, cxObj)
    End Sub


    ''' <summary>
    ''' Out-of-range values are rewritten: "1" becomes "6" rather than 2, and "15" becomes "10".
    ''' Assigning Text runs this handler again, but the new value is in range, so it stops there.
    ''' </summary>
    Private Sub txtPrec_TextChanged(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles txtPrec.TextChanged

        If IsNumeric(Trim(txtPrec.Text)) = True Then
            ' The trimmed text is implicitly converted to Double, which IsNumeric has just
            ' confirmed is possible.
            Dim aval As Double = Trim(txtPrec.Text)
            If aval < 2 Then
                txtPrec.Text = "6"
            ElseIf aval > 10 Then
                txtPrec.Text = "10"
            End If
        End If
    End Sub
End Class
