' Wizard form that runs a polygon adjacency computation: it takes an input polygon layer, an
' output layer path and an optional field, then shows the outcome in the application's shared
' result dialog. The constructor opens the help page, limits layer loading to polygons and fills
' the input combo. The input comes from the preloaded list or a browse dialog that accepts only
' polygons. The output comes from a save dialog that offers shapefile and MapInfo items.
' CheckFinishButton is the only place that enables Finish, and it reruns when the input or result
' text changes; an input change also reloads the field list.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix.CYVOVOOutRun
Imports App
Public Class GetAdjacentPolygonsWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is already set when the
    ''' help URL is built.
    ''' </summary>
    Private FHelpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry kinds passed to LayerService.LoadLayers; the constructor sets this to Polygon only.
    ''' </summary>
    Private GeoTypes As List(Of GeoType)

    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()

        Dim tp As String = "file://" + FHelpFileName + StringTable.Lookup(94663)
        helpBrowser.Navigate(tp)

        GeoTypes = New List(Of GeoType)
        GeoTypes.Add(GeoType.Polygon)
        labMessage.Text = String.Empty

        InitLayers()


    End Sub

    '************************************************************************* 
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try
            Dim fd As New ValbeLix
            Dim c As GeoFileItem
            Dim dlgRes As DialogResult
            Dim lname As String


            ' The dialog opens at the last remembered input location.
            Dim D As String = AppGlobals.Settings.inputDialogPath
            fd.SetPath(D)
            fd.Filter = AddressOf cFilter
            dlgRes = fd.ShowDialog()
            c = fd.GeoFileItem
            ' If the dialog yields no item, the handler exits and leaves the combo and settings
            ' unchanged.
            If c Is Nothing Then Return

            lname = c.FullFeatureName

            ' For a shapefile the full file name is remembered; for any other type, only its
            ' directory.
            If c.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = c.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(c.FullFileName)
            End If

            ' The name is appended even if already listed, then selected. Selecting changes the
            ' combo text, which raises TextChanged, and that reloads the field list.
            cmbLay.Items.Add(lname)
            Dim li As Integer
            li = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = li

            CheckFinishButton()
        Catch ex As Exception
            Dim res As MsgBoxResult
            res = MsgBox(ex.Message)
        End Try

    End Sub

    '************************************************************************* 
    Private Function cFilter(ByVal fItem As FileItem) As Boolean


        ' Used as the browse dialog's filter delegate, so only polygon items can be picked as
        ' input.
        If fItem.GeoItem.GeoType = GeoType.Polygon Then  'POLY
            cFilter = True
        Else
            cFilter = False
        End If

    End Function
    '************************************************************************* 
    Private Function lfCopyFilter(ByVal fItem As FileItem) As Boolean
        ' Save-dialog filter: an item passes if it is a shapefile or a MapInfo item. Both tests
        ' are evaluated because Or does not short-circuit.
        If (fItem.GeoItem.FileType = GeoFileType.Shapefile) Or
           (fItem.GeoItem.FileType = GeoFileType.MapInfo) Then

            Return True
        Else
            Return False
        End If


    End Function

    '************************************************************************* 
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            ' An empty input layer stops output selection with a message.
            If (cmbLay.Text = String.Empty) Then
                Dim res As MsgBoxResult
                res = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Return
            End If
            Dim fInpName As String

            Dim validPath As Boolean
            Dim Result As GeoFileItem
            Dim fd As New ValbeLix
            Dim D As String
            D = AppGlobals.Settings.outputDialogPath
            fd.SetPath(D)
            fd.Filter = AddressOf lfCopyFilter
            Result = fd.Save()
            If Not Result Is Nothing Then

                If Result.FileType = GeoFileType.FileGDB Then
                    ' For a geodatabase the layer name is appended to the file path, with a
                    ' separator from the string table.
                    fInpName = Result.FullFileName + StringTable.Lookup(5310) + Result.LayerName
                    ' For a geodatabase the whole file path is remembered; otherwise only its
                    ' directory.
                    AppGlobals.Settings.outputDialogPath = Result.FullFileName
                Else
                    fInpName = Result.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(Result.FullFileName)
                End If

                ' The layer-file check runs only for a valid path. If that check fails, the name
                ' is cleared. An invalid path keeps the name as is.
                validPath = PathValidator.IsValidPath(fInpName, StringTable.Lookup(1586))
                If validPath Then
                    Dim isExist As Boolean
                    isExist = LayerService.IsLayerFileValid(fInpName)
                    If Not isExist Then
                        MsgBox(StringTable.Lookup(45431) & fInpName)
                        fInpName = String.Empty
                    End If
                End If

            Else
                fInpName = String.Empty
            End If

            Dim s11 As String
            ' The name, possibly empty, goes through BuildResultPath. Writing txtResult raises
            ' TextChanged, which re-evaluates the Finish button.
            s11 = LayerService.BuildResultPath(fInpName)
            txtResult.Text = s11
            CheckFinishButton()
        Catch ex As Exception
            Dim res As MsgBoxResult
            res = MsgBox(ex.Message)
            ' Clearing the output on error also disables Finish through txtResult_TextChanged.
            txtResult.Text = String.Empty
        End Try

    End Sub


    '*************************************************************************
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim Com As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim inp1 As String
        Dim otp As String

        Dim sss As String

        inp1 = cmbLay.Text
        otp = txtResult.Text
        sss = ""

        ' On failure CheckLayerSelection writes its message into sss. The wizard then shows that
        ' message and closes, with no chance to correct the input.
        If (InputValidator.CheckLayerSelection(inp1, sss, "") = False) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = sss
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim fldName As String
        fldName = cmbFields.Text

        ' fldName is empty when no field was chosen. A return of 0 is success: the output path is
        ' saved through ResultStore. Any other value clears ResultPath.
        Dim l As Integer = Com.PolygonAdjacency(inp1, otp, fldName)

        If l = 0 Then
            ResultStore.SaveResultPath(otp)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""

            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)

        End If

        ' The result dialog opens modally at the wizard's top-left corner with the wizard's owner.
        ' The wizard closes and disposes itself after the dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()


    End Sub
    '************************************************************************* 
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' The field list is rebuilt before the Finish state is checked, because both depend on the
        ' new input name.
        InitLayerFields()
        CheckFinishButton()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckFinishButton()
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which writes its own message to
    ''' labMessage. The order is: blank input, input that fails path validation, blank result. The
    ''' output is only checked for being non-blank. When all pass, the message is cleared and Finish
    ''' is enabled.
    ''' </summary>
    Private Sub CheckFinishButton()
        Dim inp1 As String
        Dim res As String

        inp1 = cmbLay.Text
        If (Trim(inp1).Length = 0) Then
            labMessage.Text = "Задайте входной векторный слой."
            cmdFinish.Enabled = False
            Return
        End If

        If (PathValidator.IsValidPath(inp1, StringTable.Lookup(1586)) = False) Then
            labMessage.Text = "Входной векторный слой не существует."
            cmdFinish.Enabled = False
            Return
        End If

        res = txtResult.Text
        If (Trim(res).Length = 0) Then
            labMessage.Text = "Задайте слой-результат."
            cmdFinish.Enabled = False
            Return
        End If

        labMessage.Text = String.Empty
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbHeight_SelectedIndexChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmbDEM_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Re-evaluates the Finish state; this handler has no Handles clause.
        CheckFinishButton()

    End Sub

    Private Sub cmbRes_SelectedIndexChanged(sender As Object, e As EventArgs)
        CheckFinishButton()
    End Sub

    '*************************************************************************
    Private Sub InitLayers()
        Dim layList As New Collection

        ' Errors while loading are shown in a message box. The combo keeps whatever layers were
        ' added before the failure.
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to
            ' Count.
            layList = LayerService.LoadLayers(GeoTypes)
            If Not layList Is Nothing Then
                Dim i As Integer
                If layList.Count > 0 Then
                    Dim max As Integer
                    max = layList.Count
                    For i = 1 To max
                        cmbLay.Items.Add(layList.Item(i))
                    Next

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    '*************************************************************************
    Private Sub ValidateIntNumberKeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs)
        Dim tb As TextBox = sender
        Dim KeyChar As Char = e.KeyChar
        ' Setting e.Handled to True stops the key from reaching the text box. FilterKeyChar makes
        ' that decision for the box and the character.
        e.Handled = NativeMethods.FilterKeyChar(tb, KeyChar, False)

    End Sub
    Private Sub TextValida(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckFinishButton()
    End Sub

    Private Sub InitLayerFields()

        Dim layName As String
        layName = cmbLay.Text
        ' A blank name returns before clearing, so the previous field list stays.
        If layName.Length = 0 Then Exit Sub
        cmbFields.Items.Clear()
        cmbFields.Text = String.Empty

        Dim n As List(Of String)
        n = FieldService.GetFieldNamesList(layName, StringTable.Lookup(8196), True)
        ' If no field list comes back, the combo stays empty after the clear above.
        If n Is Nothing Then Return

        For Each s1 As String In n
            cmbFields.Items.Add(s1)
        Next
    End Sub
End Class
