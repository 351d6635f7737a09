' The form gathers two polygon layers (input and reference), field choices from each, a tolerance,
' a maximum count and two output paths, then hands them to an allocation run. Layer combos are
' filled from LayerService when the form is built, or extended one layer at a time through file
' dialogs. Each change to a layer, field or number reruns CheckFinish, which enables the finish
' button only when its checks all pass. Dialog start folders persist in AppGlobals.Settings
' between picks. cmdFinish_Click validates again, runs Allocate, records the result path on
' success, and shows the shared result dialog before closing and disposing the form.
Imports App

Public Class AllocateWizard
    ''' <summary>
    ''' Field initializers run before the body of New, so the help document path is ready when the
    ''' constructor builds the help address; the workspace must already be open when the form is
    ''' created.
    ''' </summary>
    Dim shelpdoc As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; the constructor fills both lists with
    ''' Polygon only, before either combo is loaded.
    ''' </summary>
    Dim FilterList As List(Of GeoCore.GeoType)
    Dim refFilterList As List(Of GeoCore.GeoType)


    Public Sub New()

        InitializeComponent()

        ' The help address is a lookup prefix, the workspace help path and a lookup suffix joined
        ' in that order.
        Dim helpURI As String = StringTable.Lookup(26263) + shelpdoc + StringTable.Lookup(47819)
        helpBrowser.Navigate(helpURI)
        FilterList = New List(Of GeoCore.GeoType)
        FilterList.Add(GeoCore.GeoType.Polygon)
        refFilterList = New List(Of GeoCore.GeoType)
        refFilterList.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""
        ' The filter lists must be filled before these calls, because each loader passes its list
        ' straight to LoadLayers.
        ListComboLayers()
        ListRefComboLayers()

    End Sub


    Private Sub ListComboLayers()

        Dim listCls As New Microsoft.VisualBasic.Collection
        ' Any error while loading is shown in a message box and leaves the list as far as it got.
        Try
            listCls = LayerService.LoadLayers(FilterList)
            If listCls IsNot Nothing Then
                If listCls.Count > 0 Then
                    ' VB Collection indices are one-based, so the loop runs from 1 to Count
                    ' inclusive.
                    For i = 1 To listCls.Count
                        Dim it = Me.cmbLay.Items.Add(listCls.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ListComboLayers, but fills the reference combo using refFilterList.
    ''' </summary>
    Private Sub ListRefComboLayers()

        Dim listCls As New Microsoft.VisualBasic.Collection
        Try
            listCls = LayerService.LoadLayers(refFilterList)
            If listCls IsNot Nothing Then
                If listCls.Count > 0 Then
                    For i = 1 To listCls.Count
                        Dim it = Me.cmbRefLay.Items.Add(listCls.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try

            Dim fileitm As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim inPnt As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(inPnt)
            ' FilterGeo limits the dialog to polygon items.
            fileDialog.Filter = AddressOf FilterGeo
            fileDialog.ShowDialog()
            fileitm = fileDialog.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem as Nothing, so nothing changes.
            If fileitm Is Nothing Then Exit Sub
            Dim l As String = fileitm.FullFeatureName
            ' For a shapefile the full file name is remembered as the next start path; for other
            ' types, its containing directory.
            If fileitm.FileType = GeoCore.GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = fileitm.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileitm.FullFileName)
            End If
            ' The picked layer is appended and selected; when this changes the combo text,
            ' cmbLay_TextChanged also refreshes the field lists and runs CheckFinish.
            cmbLay.Items.Add(l)
            Dim Index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = Index

            CheckFinish()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Dialog predicate: an item is shown only if its geometry is Polygon.
    ''' </summary>
    Private Function FilterGeo(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    ''' <summary>
    ''' Dialog predicate for save targets: accepts shapefile or file geodatabase items only.
    ''' </summary>
    Private Function filterTabularData(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB
    End Function
    ''' <summary>
    ''' An input layer is required before an output can be chosen.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                Dim r As Microsoft.VisualBasic.MsgBoxResult = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim l As String
            Dim valid As Boolean
            Dim b As Boolean
            Dim en As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim outPnt As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(outPnt)
            fileDialog.Filter = AddressOf filterTabularData
            ' Save returns the chosen item, or Nothing when the dialog is cancelled.
            en = fileDialog.Save
            Dim Res As String
            ' On cancel, l is empty but still goes through BuildResultPath, so the result box gets
            ' whatever that call returns for an empty string.
            If en Is Nothing Then
                l = String.Empty
            Else
                ' A shapefile contributes its feature name as the path; other types contribute the
                ' full file name. The remembered start folder follows the same split as the input
                ' picker.
                If en.FileType = GeoCore.GeoFileType.Shapefile Then
                    l = en.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = en.FullFileName
                Else
                    l = en.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(en.FullFileName)
                End If

                ' IsLayerFileValid runs only when IsValidPath accepts l; if IsValidPath rejects
                ' it, l is kept unchanged.
                b = PathValidator.IsValidPath(l, StringTable.Lookup(1586))
                If b = True Then
                    valid = LayerService.IsLayerFileValid(l)


                    ' A layer that fails IsLayerFileValid is reported and cleared, so
                    ' BuildResultPath receives an empty string.
                    If valid = False Then
                        MsgBox(StringTable.Lookup(45431) + l)
                        l = String.Empty
                    End If
                End If
            End If
            Res = LayerService.BuildResultPath(l)
            Me.txtResult.Text = Res
            CheckFinish()
        Catch x As Exception
            Dim r As Microsoft.VisualBasic.MsgBoxResult = MsgBox(x.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim myCls As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim l As String = Me.cmbLay.Text
        Dim lf As String = Me.txtLinkResult.Text
        Dim rl As String = Me.cmbRefLay.Text
        Dim res As String = Me.txtResult.Text
        Dim out As String = ""
        ' When CheckLayerSelection returns False it has written a message into out, which the
        ' result dialog shows before the wizard closes.
        If InputValidator.CheckLayerSelection(l, out, rl) = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = out
            ' The shared result dialog opens at the wizard's top-left corner and takes the
            ' wizard's owner, so it stays in front of the same window.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim r As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            ' Close followed by Dispose means the wizard cannot be shown again; a new instance is
            ' needed.
            Close()
            Dispose()
            Exit Sub
        End If




        ' CheckFinish has already required this text to be numeric and greater than zero before
        ' Finish could be enabled.
        Dim shift As Double = Convert.ToDouble(txtTolerance.Text)
        Dim lll As String = cmbCentersLink.Text
        Dim lft As String = cmbFacType.Text
        Dim flink As String = cmbDestinationLinkField.Text
        ' Convert.ToInt16 accepts the same range as the Short.TryParse in CheckFinish (-32768 to
        ' 32767); for example "12" becomes 12, then widens to Integer.
        Dim maxnumfac As Integer = Convert.ToInt16(Trim(txtNumFac.Text))
        ' lks is the negation of the checkbox: checked gives False, unchecked gives True.
        Dim lks As Boolean = Not chkKeepSourceSref.Checked
        ' Argument order: input, reference, link output, result output, max count, two input
        ' fields, reference field, tolerance, flag. A return of 0 takes the success branch below.
        Dim retcode As Integer = myCls.Allocate(l, rl, lf, res, maxnumfac, lll, lft, flink, shift, lks)
        If retcode = 0 Then
            ' Only a successful run stores the result path; any other return code clears
            ' ResultPath.
            ResultStore.SaveResultPath(res)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        Dim rs As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' The field lists are rebuilt before validation, so they always match the current input layer.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        UpdateUnits()
        CheckFinish()

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckFinish()
    End Sub

    ''' <summary>
    ''' Works like cmdResult_Click, but for a shapefile it builds the path as file name, a lookup
    ''' separator and layer name, and writes to txtLinkResult.
    ''' </summary>
    Private Sub cmdOutLink_Click(sender As Object, e As EventArgs) Handles cmdOutLink.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim l As String
            Dim valid As Boolean
            Dim b As Boolean
            Dim en As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim outPnt As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(outPnt)
            fileDialog.Filter = AddressOf filterTabularData
            en = fileDialog.Save
            Dim Res As String
            If en Is Nothing Then
                l = String.Empty
            Else
                If en.FileType = GeoCore.GeoFileType.Shapefile Then
                    l = en.FullFileName + StringTable.Lookup(5310) + en.LayerName
                    AppGlobals.Settings.outputDialogPath = en.FullFileName
                Else
                    l = en.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(en.FullFileName)
                End If

                b = PathValidator.IsValidPath(l, StringTable.Lookup(1586))
                If b = True Then
                    valid = LayerService.IsLayerFileValid(l)


                    If valid = False Then
                        MsgBox(StringTable.Lookup(45431) + l)
                        l = String.Empty
                    End If
                End If
            End If
            ' CheckFinish does not read txtLinkResult, so this path does not affect whether Finish
            ' is enabled.
            Res = LayerService.BuildResultPath(l)
            Me.txtLinkResult.Text = Res
            CheckFinish()
        Catch x As Exception
            MsgBox(x.Message)
            Me.txtLinkResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input present, input valid, result present, reference present,
    ''' reference valid, tolerance, count. The first failure sets its message, disables Finish and
    ''' returns, so only one message shows at a time.
    ''' </summary>
    Private Sub CheckFinish()
        Dim tx As String = Me.cmbLay.Text
        If Trim(tx).Length = 0 Then
            labMessage.Text = StringTable.Lookup(47409)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If PathValidator.IsValidPath(tx, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(47458)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim t As String = Me.txtResult.Text
        If Trim(t).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim rl As String = Me.cmbRefLay.Text
        If Trim(Me.cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(47521)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If PathValidator.IsValidPath(rl, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(47584)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Units come from the input layer when the box is checked, otherwise from the reference
        ' layer. This runs before the numeric checks, so the label updates even while tolerance or
        ' count is invalid.
        If chkKeepSourceSref.Checked = True Then
            Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(tx)
        Else
            Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(rl)
        End If

        ' Non-numeric, zero and negative tolerances share one message; for example "abc", "0" and
        ' "-1" all fail, while "0.5" passes.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim tol As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If tol <= 0.0R Then
                labMessage.Text = StringTable.Lookup(47655)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(47655)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim nfac16 As Short
        ' TryParse into Short rejects values above 32767, so "40000" gets the same message as "0"
        ' or an empty box.
        If Short.TryParse(Trim(txtNumFac.Text), nfac16) Then
            Dim nfac As Integer = nfac16
            If nfac <= 0 Then
                labMessage.Text = StringTable.Lookup(47736)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(47736)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Reaching here means every check passed, so the message clears and Finish is enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub

    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try

            Dim fileitm As GeoCore.GeoFileItem
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            ' The reference picker shares inputDialogPath with the input picker, so each opens
            ' where the other last picked.
            Dim inPolygon As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(inPolygon)
            fileDialog.Filter = AddressOf FilterRefGeo
            Dim res As DialogResult = fileDialog.ShowDialog
            fileitm = fileDialog.GeoFileItem
            If fileitm Is Nothing Then Exit Sub
            ' Appending and selecting the layer fires cmbRefLay_TextChanged when the text changes,
            ' which refreshes the reference field list.
            Dim l As String = fileitm.FullFeatureName
            If fileitm.FileType = GeoCore.GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = fileitm.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileitm.FullFileName)
            End If
            Me.cmbRefLay.Items.Add(l)
            Dim Index As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = Index

            CheckFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function FilterRefGeo(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    ''' <summary>
    ''' Reference fields are rebuilt before validation, so the destination field list matches the
    ''' selected reference layer.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        UpdateRefLinkFields()
        CheckFinish()

    End Sub


    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' The filter's return value becomes Handled; True suppresses the keystroke.
        e.Handled = NativeMethods.FilterKeyChar(tx, ch, False)
    End Sub


    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        CheckFinish()
    End Sub

    ''' <summary>
    ''' Uses the same unit rule as CheckFinish, but only when both layers are present and pass
    ''' IsValidPath.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(Me.cmbLay.Text).Length = 0 Or Trim(Me.cmbRefLay.Text).Length = 0 Then
                Exit Sub
            End If
            Dim l As String = Me.cmbLay.Text
            Dim rl As String = Me.cmbRefLay.Text
            If PathValidator.IsValidPath(l, StringTable.Lookup(1586)) = False Then
                Exit Sub
            End If
            If PathValidator.IsValidPath(rl, StringTable.Lookup(1586)) = False Then
                Exit Sub
            End If

            If Me.chkKeepSourceSref.Checked = True Then
                Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(l)
            Else
                Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(rl)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both input field combos are cleared first, so a blank layer or a Nothing field list leaves
    ''' them empty rather than showing fields from the previous layer.
    ''' </summary>
    Private Sub UpdateUnits()
        cmbCentersLink.Items.Clear()
        cmbFacType.Items.Clear()

        Dim lays As String = Me.cmbLay.Text

        If lays.Length = 0 Then Exit Sub
        Dim flds As List(Of String)
        flds = FieldService.GetFieldNamesList(lays, StringTable.Lookup(8196), False)
        If flds Is Nothing Then Exit Sub
        ' Each field name is added to both combos, so they offer the same choices.
        For Each item In flds
            Dim idx = Me.cmbCentersLink.Items.Add(item)
            Dim ick = Me.cmbFacType.Items.Add(item)
        Next
    End Sub


    Private Sub cmbCentersLink_TextChanged(sender As Object, e As EventArgs) Handles cmbCentersLink.TextChanged
        CheckFinish()
    End Sub


    ''' <summary>
    ''' Clearing first keeps stale reference fields out of the list when the layer is blank or has
    ''' no fields.
    ''' </summary>
    Private Sub UpdateRefLinkFields()
        cmbDestinationLinkField.Items.Clear()
        Dim lays As String = Me.cmbRefLay.Text

        If lays.Length = 0 Then Exit Sub
        Dim flds As List(Of String)
        flds = FieldService.GetFieldNamesList(lays, StringTable.Lookup(8196), False)
        If flds Is Nothing Then Exit Sub
        For Each item In flds
            Me.cmbDestinationLinkField.Items.Add(item)
        Next
    End Sub


    Private Sub cmbDestinationLinkField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDestinationLinkField.SelectedIndexChanged

    End Sub

    Private Sub cmbDestinationLinkField_TextChanged(sender As Object, e As EventArgs) Handles cmbDestinationLinkField.TextChanged
        CheckFinish()
    End Sub

    Private Sub txtNumFac_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumFac.KeyPress
        Dim tx As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' Only keystrokes the integer filter allows reach the box; True suppresses the key.
        e.Handled = NativeMethods.FilterIntegerKeyChar(tx, ch)
    End Sub

    Private Sub txtNumFac_TextChanged(sender As Object, e As EventArgs) Handles txtNumFac.TextChanged
        CheckFinish()
    End Sub

End Class
