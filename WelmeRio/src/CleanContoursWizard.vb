''' <summary>
''' Presents a form where the user picks a polyline input layer, an output location, a tolerance and
''' a field, then calls CleanContourGaps on a tool object and reports the outcome in the
''' application's shared result dialog. The constructor loads a local help page into the browser
''' pane and fills the layer list before the user acts. Every input change leads to CheckCondition,
''' which is the only code here that sets cmdFinish.Enabled outside the designer, so the finish
''' button stays disabled until all checks pass. Input and output browse folders are written back to
''' application settings so the next dialog opens where the user last was.
''' </summary>
Public Class CleanContoursWizard
    ''' <summary>
    ''' Built during field initialization, which runs before the constructor body, so the workspace
    ''' must already be set up when the form is created.
    ''' </summary>
    Dim htmlFile As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help\Scripts\Contour_Gap_Manage.htm"
    ''' <summary>
    ''' Geometry types passed to LoadLayers; the constructor fills it with Polyline alone before
    ''' listing layers.
    ''' </summary>
    Dim ltype As List(Of GeoCore.GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        ' Open the HTML file in the WebBrowser control in the form.
        Dim url = "file:///" & htmlFile & App.StringTable.Lookup(102029)
        helpBrowser.Navigate(url)

        ' Must be filled before getListOfLayers, because LoadLayers receives this list.
        ltype = New List(Of GeoCore.GeoType)
        ltype.Add(GeoCore.GeoType.Polyline)
        labMessage.Text = ""

        ' Choose layers that will be listed
        getListOfLayers()

    End Sub
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim etDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim inputDir As String = App.AppGlobals.Settings.inputDialogPath
            etDialog.SetPath(inputDir)
            etDialog.Filter = AddressOf ApproveGeoTypeLayerPath
            Dim res As DialogResult = etDialog.ShowDialog
            Dim openItm As GeoCore.GeoFileItem = etDialog.GeoFileItem
            ' The DialogResult is not inspected; a cancelled dialog is detected by the item being
            ' Nothing, and then nothing changes.
            If openItm Is Nothing Then Return
            Dim layName As String = openItm.FullFeatureName
            ' A file geodatabase is remembered as the database path itself, while other files are
            ' remembered by their containing folder.
            If openItm.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = openItm.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(openItm.FullFileName)
            End If

            Me.cmbLay.Items.Add(layName)
            Dim index0 As Integer = cmbLay.Items.Count - 1

            ' Selecting the new item changes the combo text, which raises TextChanged and runs
            ' getFields and CheckCondition before the explicit call below.
            cmbLay.SelectedIndex = index0
            CheckCondition()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function ApproveGeoTypeLayerPath(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoCore.GeoType.Polyline)
    End Function
    Private Function ApproveFileLayerPath(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return ((fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or
                (fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile))
    End Function

    ' Cheoose Result feature class
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An input layer is required before an output can be chosen.
            If cmbLay.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), 0, App.StringTable.Lookup(10131))
                Return
            End If
            Dim LayerName As String
            Dim fExists As Boolean
            Dim fdGeoItem As GeoCore.GeoFileItem
            Dim etDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim inputDir As String = App.AppGlobals.Settings.outputDialogPath
            etDialog.SetPath(inputDir)
            etDialog.Filter = AddressOf ApproveFileLayerPath

            Dim isOK As Boolean
            ' Save returns Nothing when the user makes no choice, which leads to an empty name
            ' below.
            fdGeoItem = etDialog.Save
            If fdGeoItem IsNot Nothing Then
                If fdGeoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the database path, the layer sign, then the
                    ' layer name. Other outputs use the file path alone.
                    LayerName = fdGeoItem.FullFileName & App.AppGlobals.LayerSign & fdGeoItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = fdGeoItem.FullFileName
                Else
                    LayerName = fdGeoItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fdGeoItem.FullFileName)
                End If

                isOK = App.PathValidator.IsValidPath(LayerName, App.StringTable.Lookup(1586))
                If isOK Then
                    fExists = App.LayerService.IsLayerFileValid(LayerName)
                    ' If the layer file check fails, the user is told and the name is emptied, so
                    ' the result box ends up holding whatever BuildResultPath returns for an empty
                    ' name.
                    If Not fExists Then
                        Dim res As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & LayerName, 0)
                        LayerName = String.Empty
                    End If
                End If
            Else
                LayerName = String.Empty
            End If
            Dim nam As String
            nam = App.LayerService.BuildResultPath(LayerName)
            ' Setting this text raises txtResult.TextChanged, which also runs CheckCondition.
            txtResult.Text = nam
            CheckCondition()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message, 0)
            ' Any failure clears the result box, which also keeps the finish button disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub
    ' Run contour gap manage
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim myTool As New AlneRix.CYVOVOOutRun(True, "VelriVan")
        Dim inputLayer As String = cmbLay.Text
        Dim resultLayer As String = txtResult.Text
        Dim tol As Double
        Try
            tol = Convert.ToDouble(txtTolerance.Text)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        Dim zField As String = cmbField.Text
        Dim ret As Integer = myTool.CleanContourGaps(inputLayer, resultLayer, tol, zField)
        ' A return of 0 is treated as success; in that case only the result path is saved,
        ' otherwise the stored path is cleared.
        If ret = 0 Then
            App.ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' Manual start position is needed for the Left and Top values below to take effect,
        ' placing the dialog over this form.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' Runs only after the modal result dialog has been closed.
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Despite its name, this handles TextChanged, so typing a layer name also reloads the fields;
    ''' fields load first so validation sees the new layer's list.
    ''' </summary>
    Private Sub cmbLay_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        getFields()
        CheckCondition()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckCondition()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order: input not blank, input path valid, result not blank, then field
    ''' chosen and present in the layer. The first failure shows its message, disables finish and
    ''' returns. The tolerance text is not checked here, so cmdFinish_Click validates it itself.
    ''' </summary>
    Private Sub CheckCondition()
        Dim resString As String = cmbLay.Text
        If Trim(resString).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Return
        End If
        Dim nam As String = txtResult.Text

        Dim fExists As Boolean
        fExists = App.PathValidator.IsValidPath(resString, App.StringTable.Lookup(1586))

        If Not fExists Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Return
        End If
        If Trim(nam).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If
        ' Units are shown only after both the input and the result have passed.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(resString)

        ' A field typed by hand must still exist in the input layer; an empty field text fails
        ' with a different message.
        If cmbField.Text.Length > 0 Then
            fExists = App.FieldService.CheckFieldExistence(resString, cmbField.Text)
            If Not fExists Then
                labMessage.Text = App.StringTable.Lookup(101895)
                cmdFinish.Enabled = False
                Return
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(101978)
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub ChangeLayer(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub cmbLay_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles cmbField.SelectedIndexChanged
    End Sub
    Private Sub cmbField_Changed(sender As Object, e As EventArgs)
        CheckCondition()
    End Sub
    ''' <summary>
    ''' Handles both events so that both typing and picking from the list re-validate.
    ''' </summary>
    Private Sub cmbField_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbField.TextChanged, cmbField.SelectedIndexChanged
        CheckCondition()
    End Sub
    Private Sub getListOfLayers()
        Dim collLayers As New Collection
        Try
            ' The returned Collection is 1-based, which is why the loop below runs from 1 to
            ' Count.
            collLayers = App.LayerService.LoadLayers(ltype)
            If collLayers Is Nothing Then Return
            If collLayers.Count > 0 Then
                For i As Integer = 1 To collLayers.Count
                    Me.cmbLay.Items.Add(collLayers(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub getFields()
        Dim ListOfFields As List(Of String)
        Dim layname As String = cmbLay.Text
        ' An empty layer name returns before clearing, so the previous field list stays in place.
        If layname.Length = 0 Then Return
        cmbField.Items.Clear()
        ' Clearing the text raises cmbField.TextChanged, which runs CheckCondition while the list
        ' is still empty.
        cmbField.Text = ""
        ListOfFields = App.FieldService.GetFieldNamesList(layname, App.StringTable.Lookup(8196), False)
        If ListOfFields Is Nothing Then Return
        For Each f As String In ListOfFields
            Me.cmbField.Items.Add(f)
        Next
    End Sub
    Private Sub tolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtTmp As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        ' Setting Handled to True stops the key from reaching the text box, so FilterKeyChar
        ' decides which characters are accepted.
        e.Handled = App.NativeMethods.FilterKeyChar(txtTmp, keyChar, False)
    End Sub
    Private Sub tolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Re-runs CheckCondition on every edit, although the tolerance value itself is parsed only
        ' when finishing.
        CheckCondition()
    End Sub
End Class
