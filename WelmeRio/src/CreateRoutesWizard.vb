' Collects an input polyline layer, an ID field, a measure mode with its fields, a start option, a
' selected-only flag and a route cap, then runs route creation through CYVOVOOutRun and reports
' the outcome in the shared ResultDialog. Choosing or typing an input layer refills the field
' combo boxes through fillIdFields. Each change to a required control calls checkRequired, which
' is the only code that enables or disables cmdFinish. Both layer pickers use ValbeLix with
' different filter callbacks and write the last location back into AppGlobals.Settings, so the
' next picker opens there.
Imports App
Imports GeoCore

Public Class CreateRoutesWizard

    ''' <summary>
    ''' The workspace directory joined with a looked-up string; the constructor appends another
    ''' looked-up string to it to build the help page address.
    ''' </summary>
    Private _docPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; it stays Nothing until the constructor
    ''' fills it with Polyline alone.
    ''' </summary>
    Private gt As List(Of GeoCore.GeoType)

    Public Sub New()

        'Dialogus letrehozasa
        InitializeComponent()
        'Dialogus feltoltese
        Dim URLAddress As String = "file:///" & _docPath & StringTable.Lookup(73303)
        helpBrowser.Navigate(URLAddress)
        ' gt must be built here, before getAvailableLayers reads it two lines later.
        Me.gt = New List(Of GeoCore.GeoType)
        gt.Add(GeoCore.GeoType.Polyline)
        labMessage.Text = ""
        ' Failures while loading layers are shown in a message box inside getAvailableLayers, so
        ' the dialog still opens with an empty list.
        getAvailableLayers()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        'Layer lekerdezese a bemenetihez
        Try

            Dim layerName As String
            Dim gi As GeoFileItem
            Dim fileD As New Tools.ValbeLix
            Dim inpsel As String = AppGlobals.Settings.inputDialogPath
            fileD.SetPath(inpsel)
            fileD.Filter = AddressOf geoLayersOnly
            ' The outcome is judged by GeoFileItem rather than the dialog result; a Nothing item
            ' means no layer was picked.
            Dim dr As DialogResult = fileD.ShowDialog
            gi = fileD.GeoFileItem

            If gi Is Nothing Then

                Exit Sub
            End If

            layerName = gi.FullFeatureName

            ' For a file geodatabase the whole .gdb path is stored so the next picker opens inside
            ' it; otherwise only the folder is kept, e.g. C:\data\roads.shp stores C:\data.
            If gi.FileType = GeoFileType.FileGDB Then

                AppGlobals.Settings.inputDialogPath = gi.FullFileName

            Else

                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(gi.FullFileName)
            End If

            ' The picked layer is appended without a duplicate check, so picking the same layer
            ' twice lists it twice; selecting it changes cmbLay.Text, which also runs fillIdFields
            ' through the TextChanged handler.
            cmbLay.Items.Add(layerName)
            Dim last As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = last
            checkRequired()

        Catch exc As Exception

            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Filter for the input picker: it accepts an item only when its geometry is a polyline,
    ''' matching the list loaded into gt.
    ''' </summary>
    Private Function geoLayersOnly(ByVal item As Tools.FileItem) As Boolean

        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline

    End Function

    Private Function treeLayersOnly(ByVal item As Tools.FileItem) As Boolean

        ' Filter for the output picker: it accepts an item only when its file type is FileGDB.
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        'Kimenet meghatarozasa
        Try

            ' An output can be chosen only after an input; with no input a message is shown and
            ' the picker never opens.
            If cmbLay.Text = String.Empty Then

                Dim mrb As MsgBoxResult = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim layerName As String
            Dim res As Boolean
            Dim exi As Boolean
            Dim gi As GeoFileItem
            Dim outpsel As String = AppGlobals.Settings.outputDialogPath
            Dim fileD As New Tools.ValbeLix
            fileD.SetPath(outpsel)
            fileD.Filter = AddressOf treeLayersOnly
            ' Save returns Nothing when no target is chosen; the name then becomes empty and
            ' BuildResultPath receives an empty string.
            gi = fileD.Save

            If Not gi Is Nothing Then

                If gi.FileType = GeoFileType.FileGDB Then

                    ' For OE files the layer lives inside the file, so the name is the file path,
                    ' the container/layer separator and the layer name. The saved dialog path then keeps the
                    ' whole file rather than its folder.
                    layerName = gi.FullFileName & AppGlobals.LayerSign & gi.LayerName
                    AppGlobals.Settings.outputDialogPath = gi.FullFileName
                Else
                    layerName = gi.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(gi.FullFileName)
                End If

                ' Only a name that passes PathValidator goes on to the file check; a failing file
                ' check shows a message and clears the name.
                exi = PathValidator.IsValidPath(layerName, StringTable.Lookup(1586))

                If exi Then

                    res = LayerService.IsLayerFileValid(layerName)

                    If res = False Then

                        Dim mrb As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' Setting txtResult raises its TextChanged handler, which already runs checkRequired
            ' before the explicit call below.
            Dim layFilePath As String = LayerService.BuildResultPath(layerName)
            txtResult.Text = layFilePath

            checkRequired()

        Catch exc As Exception

            ' Clearing the result text after an error keeps Finish disabled whenever the text
            ' actually changes.
            Dim mrb As MsgBoxResult = MsgBox(exc.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        'Alg. vegrehajtasa
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim inputLayer As String
        Dim resultLayer As String
        inputLayer = cmbLay.Text
        resultLayer = txtResult.Text

        Dim tx As String = ""
        ' CheckLayerSelection returns False with its message in tx; the wizard then shows that
        ' message and closes without running, although outRun is already constructed.
        Dim dup As Boolean = InputValidator.CheckLayerSelection(inputLayer, tx, "")
        If Not dup Then
            ' The result dialog is placed at the wizard's position, given the wizard's owner, and
            ' shown modally before the wizard closes and is disposed.
            App.AppContext.MainForms.ResultDialog.labRes.Text = tx
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        ' mCol and mCol2 stay empty unless the mode needs them: op0 passes no measure field, op1
        ' one, and the last branch two.
        Dim ids As String = cmbIdField.Text
        Dim dir As String
        Dim mCol As String = String.Empty
        Dim mCol2 As String = String.Empty
        'Iranyradio
        If op0.Checked = True Then
            ' Each direction is a looked-up string handed unchanged to CreateRoutes; the Else
            ' branch covers op2 and also the case where no option is checked.
            dir = StringTable.Lookup(73171)
        ElseIf op1.Checked = True Then
            dir = StringTable.Lookup(73184)
            mCol = cmbM.Text
        Else
            dir = StringTable.Lookup(73207)
            mCol = cmbMFrom.Text
            mCol2 = cmbMTo.Text
        End If

        Dim dirStart As String
        If opStart0.Checked = True Then
            ' When none of the first three start options is checked, the fourth value is used.
            dirStart = StringTable.Lookup(73226)
        ElseIf opStart1.Checked = True Then
            dirStart = StringTable.Lookup(73231)
        ElseIf opStart2.Checked = True Then
            dirStart = StringTable.Lookup(73236)
        Else
            dirStart = StringTable.Lookup(73241)
        End If

        ' chkSelected and txtMax are hidden in op2 mode by op_Click, but their values are still
        ' read here and passed on.
        Dim sel As Boolean = chkSelected.Checked
        Dim maxRoutes As Integer
        ' Non-numeric text falls back to 1000. Numeric text goes through CInt, which rounds halves
        ' to even: "12.5" gives 12 and "13.5" gives 14. Text beyond the Integer range also falls
        ' back to 1000.
        If Not IsNumeric(txtMax.Text) Then
            maxRoutes = 1000
        Else
            Try
                maxRoutes = CInt(txtMax.Text)
            Catch exc As OverflowException
                maxRoutes = 1000
            End Try
        End If

        ' A return of 0 means success: the result path is saved through ResultStore and the
        ' success message is shown; any other value clears ResultStore.ResultPath.
        Dim res2 As Integer = outRun.CreateRoutes(inputLayer, resultLayer, ids, dir, mCol, mCol2, dirStart, sel, maxRoutes)
        If res2 = 0 Then
            ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Unlike the finish path, closing here does not call Dispose.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        'Dialogus bezarasa
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Typing into cmbLay re-queries FieldService for every character, because each text change
    ''' refills the field lists before validating.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged

        'Etv vezerles
        fillIdFields()
        checkRequired()

    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged

        'Etv vezerles
        checkRequired()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, so labMessage shows only the
    ''' first missing item; with op2 checked, From filled and To blank, the To message is shown and
    ''' Finish is disabled.
    ''' </summary>
    Private Sub checkRequired()

        'Szukseges feltetelek tesztelese
        Dim inpR As String = cmbLay.Text

        If Trim(inpR).Length = 0 Then

            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The input must pass the same PathValidator check, with the same looked-up argument, that
        ' the output picker uses.
        Dim res As Boolean = PathValidator.IsValidPath(inpR, StringTable.Lookup(1586))

        If Not res Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim resR As String = txtResult.Text

        If Trim(resR).Length = 0 Then

            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(cmbIdField.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(73246)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The op0 mode needs no measure field, so this branch is empty on purpose.
        If op0.Checked = True Then

        ElseIf op1.Checked = True Then
            If Trim(cmbM.Text).Length = 0 Then
                labMessage.Text = StringTable.Lookup(71434)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else

            If Trim(cmbMFrom.Text).Length = 0 Then
                labMessage.Text = StringTable.Lookup(70544)
                cmdFinish.Enabled = False
                Exit Sub
            End If

            If Trim(cmbMTo.Text).Length = 0 Then
                labMessage.Text = StringTable.Lookup(70609)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Reached only when every check above has passed, which is the single place Finish becomes
        ' enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Only selection changes re-validate these three combos; text typed into them without
    ''' selecting an item does not call checkRequired.
    ''' </summary>
    Private Sub cmbMFrom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbM.SelectedIndexChanged, cmbMFrom.SelectedIndexChanged, cmbMTo.SelectedIndexChanged
        checkRequired()
    End Sub


    ''' <summary>
    ''' The Collection from LoadLayers is 1-based, hence the loop from 1 to Count; a Nothing or
    ''' empty result leaves cmbLay unchanged.
    ''' </summary>
    Private Sub getAvailableLayers()

        Dim cargv As New Collection

        Try

            cargv = LayerService.LoadLayers(gt)

            If Not cargv Is Nothing Then

                If cargv.Count > 0 Then
                    Dim n As Integer = cargv.Count

                    For i As Integer = 1 To n

                        cmbLay.Items.Add(cargv(i))
                    Next
                End If
            End If

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Two FieldService queries with different lookup keys fill the combos: the first list feeds
    ''' the three measure combos, the second feeds the ID combo. If the first returns Nothing the
    ''' method exits early and the ID combo stays empty. Unlike the measure combos, the ID combo's
    ''' text is not cleared.
    ''' </summary>
    Private Sub fillIdFields()

        Dim fn As String = cmbLay.Text

        If fn.Length = 0 Then

            Exit Sub
        End If

        cmbMFrom.Items.Clear()
        cmbMTo.Items.Clear()
        cmbM.Items.Clear()
        cmbIdField.Items.Clear()

        cmbMFrom.Text = ""
        cmbMTo.Text = ""
        cmbM.Text = ""

        Dim entCols As List(Of String) = FieldService.GetFieldNamesList(fn, StringTable.Lookup(8183), False)

        If entCols Is Nothing Then Exit Sub

        For Each fname As String In entCols
            Dim i1 As Integer = cmbMFrom.Items.Add(fname)
            cmbMTo.Items.Add(fname)
            cmbM.Items.Add(fname)
        Next

        entCols = FieldService.GetFieldNamesList(fn, StringTable.Lookup(8196), False)

        If entCols Is Nothing Then Exit Sub

        For Each fname As String In entCols
            Dim i1 As Integer = cmbIdField.Items.Add(fname)
        Next
    End Sub

    Private Sub CreateRoutesWizard_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Shows the controls for the chosen mode: op0 uses no measure, op1 one measure field, op2 From
    ''' and To fields while hiding the direction group, selected-only flag and route cap. Validation
    ''' runs afterwards because the required fields depend on the mode.
    ''' </summary>
    Private Sub op_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op0.Click, op1.Click, op2.Click

        If op0.Checked = True Then

            cmbM.Visible = False
            cmbMFrom.Visible = False
            cmbMTo.Visible = False
            labM.Visible = False
            labMFrom.Visible = False
            labMTo.Visible = False
            grDir.Visible = True
            chkSelected.Visible = True
            labMax.Visible = True
            txtMax.Visible = True

        ElseIf op1.Checked = True Then

            cmbM.Visible = True
            cmbMFrom.Visible = False
            cmbMTo.Visible = False
            labM.Visible = True
            labMFrom.Visible = False
            labMTo.Visible = False
            grDir.Visible = True
            chkSelected.Visible = True
            labMax.Visible = True
            txtMax.Visible = True

        ElseIf op2.Checked = True Then

            cmbM.Visible = False
            cmbMFrom.Visible = True
            cmbMTo.Visible = True
            labM.Visible = False
            labMFrom.Visible = True
            labMTo.Visible = True
            grDir.Visible = False
            chkSelected.Visible = False
            labMax.Visible = False
            txtMax.Visible = False
        Else

            ' With no option checked, op0 is forced on and its layout applied, so the form always
            ' has a mode.
            op0.Checked = True
            cmbM.Visible = False
            cmbMFrom.Visible = False
            cmbMTo.Visible = False
            labM.Visible = False
            labMFrom.Visible = False
            labMTo.Visible = False
            grDir.Visible = True
            chkSelected.Visible = True
            labMax.Visible = True
            txtMax.Visible = True
        End If

        checkRequired()


    End Sub

    Private Sub cmbIdField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIdField.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' This handles both TextChanged and SelectedIndexChanged, so one selection may call
    ''' checkRequired twice; it only sets the label and button, so repeated calls give the same
    ''' result.
    ''' </summary>
    Private Sub cmbIdField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIdField.TextChanged, cmbIdField.SelectedIndexChanged

        checkRequired()
    End Sub

    Private Sub txtMax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMax.KeyPress

        Dim box As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' Setting Handled to True drops the typed character; pasted text does not raise KeyPress,
        ' which is why the finish handler still checks the value with IsNumeric.
        e.Handled = NativeMethods.FilterIntegerKeyChar(box, ch)

    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged

    End Sub
End Class
