' Runs a wizard form that takes a polygon input layer, a main output path, an optional second
' output path, a fuzzy tolerance and a field name, then passes them to CleanPolygons. Layers come
' from the preloaded list or from the browse dialog, and any change of the layer text reloads the
' default tolerance and the field list and re-checks the form. checkConditions is the only place
' that sets the Finish button's Enabled state; it needs a non-blank, valid input layer and a
' non-blank main output. On Finish, the shared result dialog opens at the wizard's position with a
' success or error message, and the wizard then closes and disposes itself.
Imports MelroDor
Imports AlneRix

Public Class CleanPolygonWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up suffix; the constructor places it between two
    ''' looked-up strings to build the address shown in helpBrowser.
    ''' </summary>
    Dim helpPath As String
    ''' <summary>
    ''' Geometry types passed to LoadLayers; it holds only Polygon, so the preloaded list agrees
    ''' with the browse dialog's filter1.
    ''' </summary>
    Dim geoTypeList As List(Of GeoCore.GeoType)

    Public Sub New()
        helpPath = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
        InitializeComponent()
        Dim t As String
        t = App.StringTable.Lookup(26263) + helpPath + App.StringTable.Lookup(95699)
        helpBrowser.Navigate(t)
        geoTypeList = New List(Of GeoCore.GeoType)
        geoTypeList.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""
        ' Must run after geoTypeList is filled, because initFromList passes that list to
        ' LoadLayers.
        initFromList()
    End Sub

#Region "Wizard"
    ''' <summary>
    ''' Browses for a polygon layer, adds its feature name to cmbLay and selects it; the text change
    ''' that follows reloads tolerance and fields through cmbLay_TextChanged.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim Selitem As GeoCore.GeoFileItem
            Dim selDia As New GeoCore.Tools.ValbeLix

            Dim startPath As String = App.AppGlobals.Settings.inputDialogPath
            selDia.SetPath(startPath)

            selDia.Filter = AddressOf filter1
            selDia.ShowDialog()
            Selitem = selDia.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem as Nothing, and the method returns without
            ' changing anything.
            If Selitem Is Nothing Then Return
            Dim shortf As String = Selitem.FullFeatureName
            ' For a shapefile the full file name becomes the next start path; for other types the
            ' containing directory does.
            If Selitem.FileType = GeoCore.GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = Selitem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(Selitem.FullFileName)
            End If

            ' Nothing checks for an existing entry, so browsing the same layer twice lists it
            ' twice.
            Dim idx = cmbLay.Items.Add(shortf)
            Dim c As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = c
            checkConditions()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function filter1(ByVal itm As GeoCore.Tools.FileItem) As Boolean
        Return itm.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    Private Function filter2(ByVal itm As GeoCore.Tools.FileItem) As Boolean

        ' Lets the output dialog accept only Shapefile or MapInfo items; Or evaluates both
        ' comparisons.
        Return itm.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or itm.GeoItem.FileType = GeoCore.GeoFileType.MapInfo

    End Function

    ''' <summary>
    ''' Picks the main output path; an input layer must be chosen first, and the resulting path goes
    ''' into txtResult, which gates Finish.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If

            Dim str As String
            Dim selDia As New GeoCore.Tools.ValbeLix
            Dim startPath As String = App.AppGlobals.Settings.outputDialogPath
            selDia.SetPath(startPath)
            selDia.Filter = AddressOf filter2
            ' Save returns Nothing when cancelled, and str then becomes empty.
            Dim item As GeoCore.GeoFileItem = selDia.Save
            If Not item Is Nothing Then
                If item.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase a separator and the layer name follow the file name. Other
                    ' types use the file name alone.
                    str = item.FullFileName & App.StringTable.Lookup(5310) & item.LayerName
                    App.AppGlobals.Settings.outputDialogPath = item.FullFileName
                Else
                    str = item.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
                End If
                ' Only a path that passes the validator is tested with IsLayerFileValid; a
                ' rejected layer shows its path in a message, and str is cleared.
                If App.PathValidator.IsValidPath(str, App.StringTable.Lookup(1586)) Then
                    Dim e1 = App.LayerService.IsLayerFileValid(str)
                    If Not e1 Then
                        Dim t = MsgBox(App.StringTable.Lookup(45431) & str)
                        str = String.Empty
                    End If
                End If
            Else
                str = String.Empty
            End If
            ' BuildResultPath runs even for an empty str, so txtResult takes whatever it returns
            ' for that case.
            Dim p As String = App.LayerService.BuildResultPath(str)
            txtResult.Text = p

            checkConditions()

        Catch ex As Exception
            Dim t = MsgBox(ex.Message)
            ' Clearing txtResult after any exception fires its TextChanged, and checkConditions
            ' then disables Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim p0 As String = cmbLay.Text
        Dim p1 As String = txtResult.Text
        Dim emsg As String = ""
        ' CheckLayerSelection fills emsg when the layer is rejected; that message is shown, and
        ' the wizard closes without running the cleanup.
        Dim hCond = Not App.InputValidator.CheckLayerSelection(p0, emsg, "")
        If hCond Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = emsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else
            Dim tolerance As Double
            ' проверить задан ли коэф. подгонки
            If IsNumeric(Trim(txtTolerance.Text)) Then tolerance = CDbl(Trim(txtTolerance.Text)) Else tolerance = App.LayerService.GetDefaultFuzzyTolerance(p0)
            Dim dupresult As String = txtDupResult.Text
            Dim Fldr As String = cmbFields.Text

            ' A return of 0 counts as success; any other value means no output layer was made.
            Dim res As Integer = outRun.CleanPolygons(p0, p1, tolerance, dupresult, Fldr)
            If res = 0 Then
                ' ok
                App.ResultStore.SaveResultPath(p1)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Else
                ' выходного слоя не создано - ошибка
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
            End If
            ' The result dialog opens at the wizard's top-left corner and shares its owner.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            Dim ds = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub


    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        initstpFuzzy()
        initFields()
        checkConditions()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkConditions()

    End Sub
    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, so labMessage shows only that one.
    ''' lblUnits is refreshed only when the input layer passes. Tolerance and the second output are
    ''' not checked.
    ''' </summary>
    Private Sub checkConditions()
        Dim labLayName As String = cmbLay.Text
        If Trim(labLayName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not App.PathValidator.IsValidPath(labLayName, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(45737)
                cmdFinish.Enabled = False
                Exit Sub
            End If
            lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(labLayName)
        End If

        Dim outp As String = txtResult.Text
        If Trim(outp).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    Private Sub cmbLay_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    Private Sub cmbLay_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub cmbLay_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        checkConditions()
    End Sub
    Private Sub cmbLay_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        checkConditions()
    End Sub
#End Region
    ''' <summary>
    ''' LoadLayers returns a VB Collection, which is indexed from 1. Errors are shown in a message
    ''' box, and the form still opens with an empty list.
    ''' </summary>
    Private Sub initFromList()
        ' The empty Collection is replaced by the LoadLayers result; a Nothing or empty result
        ' leaves cmbLay unchanged.
        Dim col As New Collection
        Try
            col = App.LayerService.LoadLayers(geoTypeList)
            If Not col Is Nothing Then
                If col.Count > 0 Then
                    Dim c As Integer = col.Count
                    For i = 1 To c
                        Dim idx = cmbLay.Items.Add(col(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb = DirectCast(sender, TextBox)
        Dim c = e.KeyChar
        ' When FilterKeyChar returns True, Handled keeps the character out of the box.
        Dim bq As Boolean = App.NativeMethods.FilterKeyChar(tb, c, False)
        e.Handled = bq
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' checkConditions does not read the tolerance, so this only refreshes the message, units
        ' label and Finish state.
        checkConditions()
    End Sub
    ''' <summary>
    ''' Rebuilds cmbFields from the selected layer's field names and clears any chosen field first.
    ''' </summary>
    Private Sub initFields()
        Dim olayname As String = cmbLay.Text
        ' This test is not trimmed, and it returns before clearing, so emptying the layer text
        ' keeps the old field list.
        If olayname.Length = 0 Then Return
        cmbFields.Items.Clear()
        cmbFields.Text = ""
        Dim plist = App.FieldService.GetFieldNamesList(olayname, App.StringTable.Lookup(8183), True)
        ' A Nothing list leaves cmbFields empty, because it was cleared above.
        If plist Is Nothing Then Return
        For Each it In plist
            Dim idx = cmbFields.Items.Add(it)
        Next
    End Sub
    ''' <summary>
    ''' Overwrites txtTolerance with the layer's default; it runs on every layer text change and on
    ''' the reset button, so a typed tolerance is lost when the layer changes.
    ''' </summary>
    Private Sub initstpFuzzy()
        ' задание шага по умолчанию
        Dim olayname As String = cmbLay.Text
        If Trim(olayname).Length = 0 Then Return
        ' A blank or invalid layer returns here, so the previous tolerance stays.
        If Not App.PathValidator.IsValidPath(olayname, App.StringTable.Lookup(1586)) Then Return
        Dim x0 As Double = App.LayerService.GetDefaultFuzzyTolerance(olayname)
        txtTolerance.Text = x0.ToString
    End Sub

    Private Sub cmbResetFuzzy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResetFuzzy.Click
        initstpFuzzy()
    End Sub

    ''' <summary>
    ''' Same flow as cmdResult_Click, but the path goes to txtDupResult. checkConditions does not
    ''' read that box, so this output stays optional for Finish.
    ''' </summary>
    Private Sub cmdOutLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOutLink.Click
        Try
            If cmbLay.Text = String.Empty Then
                Dim t = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If

            Dim str As String
            Dim selDia As New GeoCore.Tools.ValbeLix
            Dim startPath As String = App.AppGlobals.Settings.outputDialogPath
            selDia.SetPath(startPath)
            selDia.Filter = AddressOf filter2
            Dim item As GeoCore.GeoFileItem = selDia.Save
            If Not item Is Nothing Then
                If item.FileType = GeoCore.GeoFileType.FileGDB Then
                    str = item.FullFileName & App.StringTable.Lookup(5310) & item.LayerName
                    App.AppGlobals.Settings.outputDialogPath = item.FullFileName
                Else
                    str = item.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
                End If
                If App.PathValidator.IsValidPath(str, App.StringTable.Lookup(1586)) Then
                    Dim e1 = App.LayerService.IsLayerFileValid(str)
                    If Not e1 Then
                        Dim t = MsgBox(App.StringTable.Lookup(45431) & str)
                        str = String.Empty
                    End If
                End If
            Else
                str = String.Empty
            End If
            Dim p As String = App.LayerService.BuildResultPath(str)
            txtDupResult.Text = p

            checkConditions()

        Catch ex As Exception
            Dim t = MsgBox(ex.Message)
            ' Only txtDupResult is cleared on error; the main output and the Finish state are
            ' unaffected.
            txtDupResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Empty handler, so edits to the second output path do not re-check the form.
    ''' </summary>
    Private Sub txtDupResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDupResult.TextChanged

    End Sub
End Class
