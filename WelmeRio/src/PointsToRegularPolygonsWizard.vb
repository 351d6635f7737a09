' Runs a dialog that collects a point layer, an output destination, a side count, a side size and
' a rotation angle, then passes them to CYVOVOOutRun.PointsToRegularPolygons. The constructor
' fills the layer list. Changing the layer text refills the two field lists. Every edit reruns
' ControlUpdate, which is the only place the Finish button is enabled. Finish reads the controls,
' runs the operation, records or clears the result path in App.ResultStore, shows the shared
' result dialog over this form, and then closes and disposes the form.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix


Public Class PointsToRegularPolygonsWizard
    ''' <summary>
    ''' Built once per instance from the workspace directory and a string-table entry; the
    ''' constructor uses it to build the help page address.
    ''' </summary>
    Private ReadOnly _helpHtmlFileName As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers, so the initial layer list holds only point layers.
    ''' </summary>
    Private _inputGeoTypes As List(Of GeoType)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim url As String = App.StringTable.Lookup(26263) + _helpHtmlFileName + App.StringTable.Lookup(91675)
        helpBrowser.Navigate(url)

        ' Only Point is added, which matches the IsLayerPoint filter used by the browse dialog.
        _inputGeoTypes = New List(Of GeoType)
        _inputGeoTypes.Add(GeoType.Point)

        'controls initialization
        labMessage.Text = ""

        cmbType.Items.Add(App.StringTable.Lookup(91736))
        cmbType.Items.Add(App.StringTable.Lookup(91753))
        cmbType.Items.Add(App.StringTable.Lookup(91772))
        ' Starts on the third unit entry; Finish later passes cmbType.Text through unchanged as
        ' the side-size units.
        cmbType.Text = App.StringTable.Lookup(91772)
        ' Filling the combo can raise cmbLay events, so it runs last, after labMessage and the
        ' unit list are ready.
        FillLayerCombo()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim theFileItem As GeoFileItem
            Dim theDialog As ValbeLix
            theDialog = New ValbeLix
            Dim layPath As String = App.AppGlobals.Settings.inputDialogPath
            theDialog.SetPath(layPath)
            ' The browse dialog lists only items whose geometry is Point, matching the preloaded
            ' layers.
            theDialog.Filter = AddressOf IsLayerPoint
            theDialog.ShowDialog()
            theFileItem = theDialog.GeoFileItem
            ' A cancelled dialog leaves the combo, the remembered path and the Finish state
            ' untouched.
            If theFileItem Is Nothing Then Exit Sub
            Dim cmbText As String = theFileItem.FullFeatureName
            ' For a file geodatabase the remembered folder is the geodatabase path itself; for
            ' other files it is the containing directory, so the next browse opens in the same
            ' place.
            If theFileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = theFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(theFileItem.FullFileName)
            End If

            ' The chosen layer is appended even if it is already listed, then selected. Selecting
            ' it changes cmbLay.Text, which refills the field lists through cmbLay_TextChanged.
            cmbLay.Items.Add(cmbText)
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index
            ControlUpdate()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function IsLayerPoint(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Point
    End Function

    ''' <summary>
    ''' Save-dialog filter that accepts an item only when its GeoItem FileType is FileGDB.
    ''' </summary>
    Private Function IsFileOrGdb(fi As FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoFileType.FileGDB Or fi.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be chosen before an input layer, so the user is warned and nothing
            ' changes.
            If cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim theFileItem As GeoFileItem
            Dim theDialog As ValbeLix
            theDialog = New ValbeLix
            Dim layPath As String = App.AppGlobals.Settings.outputDialogPath
            theDialog.SetPath(layPath)
            theDialog.Filter = AddressOf IsFileOrGdb
            theFileItem = theDialog.Save()

            Dim fileName As String
            Dim exists, isOk As Boolean
            If theFileItem IsNot Nothing Then
                If theFileItem.FileType = GeoFileType.FileGDB Then
                    ' Inside a geodatabase the target is the geodatabase path, a string-table
                    ' entry and the layer name joined together.
                    fileName = theFileItem.FullFileName + App.StringTable.Lookup(5310) + theFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = theFileItem.FullFileName
                Else
                    fileName = theFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(theFileItem.FullFileName)
                End If

                ' The layer check runs only when the path validates; a path that does not validate
                ' is passed on as is.
                exists = App.PathValidator.IsValidPath(fileName, App.StringTable.Lookup(1586))
                If exists Then
                    isOk = App.LayerService.IsLayerFileValid(fileName)
                    If Not isOk Then
                        MsgBox(App.StringTable.Lookup(45431) + fileName)
                        ' An existing but unusable layer is rejected by emptying the name, the
                        ' same as a cancelled dialog.
                        fileName = String.Empty
                    End If
                End If
            Else
                fileName = String.Empty
            End If

            ' BuildResultPath gets either the chosen name or an empty string. Setting txtResult
            ' reruns ControlUpdate through its TextChanged handler.
            Dim text As String = App.LayerService.BuildResultPath(fileName)
            txtResult.Text = text
            ControlUpdate()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Emptying the result text after an error keeps Finish disabled, because every early
            ' exit in ControlUpdate disables it.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim theRunner As New CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inFile As String = cmbLay.Text
        Dim outFile As String = txtResult.Text
        Dim errMsg As String = ""
        ' A failed layer check shows errMsg in the shared result dialog, placed over this form,
        ' and closes the form without running anything.
        Dim isParamOk As Boolean = App.InputValidator.CheckLayerSelection(inFile, errMsg)
        If Not isParamOk Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errMsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' These conversions have no Try. They rely on ControlUpdate having accepted the side count
        ' and numeric size before Finish was enabled. For example, "5" gives 5, while "2" would
        ' have kept Finish disabled.
        Dim numbSides As Integer = CType(Trim(txtSides.Text), Integer)
        Dim sideSizeUnits As String = cmbType.Text
        Dim sideSizeMap As String
        Dim sideSizeNum As Double
        Dim angleMap As String
        Dim angleNum, sideSize As Double
        ' A field-driven size sends the field name and a numeric size of 0; a typed size sends the
        ' number and an empty field name. Exactly one of the pair carries the value.
        If chkSize.Checked Then
            sideSizeMap = cmbSize.Text
            sideSizeNum = 0
        Else
            sideSizeNum = CType(Trim(txtSize.Text), Double)
            sideSizeMap = String.Empty
        End If
        If chkAngle.Checked Then
            angleMap = cmbAngle.Text
            angleNum = 0
        Else
            ' ControlUpdate never validates the angle, so typed text that is not numeric, or is
            ' empty, is sent as 0.
            If IsNumeric(Trim(txtAngle.Text)) Then
                angleNum = CType(Trim(txtAngle.Text), Double)
            Else
                angleNum = 0
            End If
            angleMap = String.Empty
        End If

        Dim retOut As Integer = theRunner.PointsToRegularPolygons(inFile, outFile, numbSides, sideSizeUnits,
                                                                  sideSizeNum, sideSizeMap, angleNum, angleMap)

        ' A return of 0 stores outFile as the result path. Any other value clears ResultPath and
        ' shows the failure text.
        If retOut = 0 Then
            App.ResultStore.SaveResultPath(outFile)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A new layer name first reloads the field lists and then rechecks the form, so the size-field
    ''' check sees the cleared cmbSize.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        FillFieldCombos()
        ControlUpdate()
    End Sub


    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        ControlUpdate()
    End Sub


    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets labMessage and
    ''' disables Finish. The order is: layer present, layer path valid, result present, side count
    ''' an integer of at least 3, then size field chosen or typed size greater than 0. Finish is
    ''' enabled only when every check passes.
    ''' </summary>
    Private Sub ControlUpdate()
        Dim layName As String
        Dim vectorName As String
        Dim valSide As Double

        layName = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586)) Then
                labMessage.Text = App.StringTable.Lookup(45737)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' The units label is refreshed only after the layer passes both checks, so it can show the
        ' units of a previous layer.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layName)
        vectorName = txtResult.Text
        If Trim(vectorName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim inum As Integer
        ' Text that is not an integer and integers below 3 share one message; "3" passes and "2"
        ' fails.
        If Integer.TryParse(Trim(txtSides.Text), inum) Then
            If inum < 3 Then
                labMessage.Text = App.StringTable.Lookup(91488)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(91488)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If chkSize.Checked Then
            If Trim(cmbSize.Text).Length = 0 Then
                labMessage.Text = App.StringTable.Lookup(91569)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            ' Typed sizes must parse and be greater than 0: "0" and "-1" fail, "2.5" passes.
            If IsNumeric(Trim(txtSize.Text)) Then
                valSide = Convert.ToDouble(Trim(txtSize.Text))
                If valSide <= 0 Then
                    labMessage.Text = App.StringTable.Lookup(91618)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = App.StringTable.Lookup(91618)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub


    Private Sub cmbAngle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngle.SelectedIndexChanged
    End Sub

    Private Sub cmbAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbAngle.TextChanged
        ControlUpdate()
    End Sub

    Private Sub cmbsize_selected(sender As Object, e As EventArgs) Handles cmbSize.SelectedIndexChanged
    End Sub

    Private Sub cmbsize_textchanged(sender As Object, e As EventArgs) Handles cmbSize.TextChanged, cmbSize.SelectedIndexChanged
        ControlUpdate()
    End Sub

    Private Sub FillLayerCombo()
        Dim layList As Collection = New Collection
        ' Any exception while loading is shown in a message box; the combo keeps the items added
        ' before it.
        Try
            layList = App.LayerService.LoadLayers(_inputGeoTypes)
            If layList IsNot Nothing Then
                If layList.Count > 0 Then
                    Dim cc As Integer = layList.Count
                    ' VB Collection indexing starts at 1, so the loop runs from 1 to Count.
                    For i As Integer = 1 To cc
                        cmbLay.Items.Add(layList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' An empty layer name leaves both lists as they were. Otherwise the lists and their text are
    ''' cleared first, so no field from the previous layer remains.
    ''' </summary>
    Private Sub FillFieldCombos()
        Dim layName As String = cmbLay.Text
        If layName.Length = 0 Then
            Exit Sub
        End If

        cmbSize.Items.Clear()
        cmbAngle.Items.Clear()
        cmbSize.Text = ""
        cmbAngle.Text = ""

        ' When no field list comes back, both combos stay empty, and a field-driven size then
        ' fails ControlUpdate.
        Dim fields As List(Of String) = App.FieldService.GetFieldNamesList(layName, App.StringTable.Lookup(8183), False)
        If fields Is Nothing Then
            Exit Sub
        End If
        For Each colName As String In fields
            cmbSize.Items.Add(colName)
            cmbAngle.Items.Add(colName)
        Next

    End Sub


    ''' <summary>
    ''' Shared by both check boxes. Each check box switches its value between the text box and the
    ''' field combo, and ControlUpdate then rechecks the inputs.
    ''' </summary>
    Private Sub ChkSize_CheckedChanged(sender As Object, e As EventArgs) Handles chkSize.CheckedChanged, chkAngle.CheckedChanged
        If chkSize.Checked Then
            txtSize.Visible = False
            cmbSize.Visible = True
        Else
            txtSize.Visible = True
            cmbSize.Visible = False
        End If

        If chkAngle.Checked Then
            txtAngle.Visible = False
            cmbAngle.Visible = True
        Else
            txtAngle.Visible = True
            cmbAngle.Visible = False
        End If

        ControlUpdate()
    End Sub

    ''' <summary>
    ''' Setting e.Handled to the filter result drops the keystroke when FilterIntegerKeyChar returns
    ''' True.
    ''' </summary>
    Private Sub txtSides_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSides.KeyPress
        Dim a1 As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterIntegerKeyChar(a1, keyChar)
    End Sub

    Private Sub txtSides_TextChanged(sender As Object, e As EventArgs) Handles txtSides.TextChanged
        ControlUpdate()
    End Sub

    ''' <summary>
    ''' The size and angle boxes share one key filter through FilterKeyChar, called with False.
    ''' </summary>
    Private Sub txts_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSize.KeyPress, txtAngle.KeyPress
        Dim a1 As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(a1, keyChar, False)
    End Sub

    Private Sub txts_TextChanged(sender As Object, e As EventArgs) Handles txtSize.TextChanged, txtAngle.TextChanged
        ControlUpdate()
    End Sub
End Class
