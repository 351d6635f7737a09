' Collects a layer, an output path and styling options, then passes them all to ExportToGoogle on
' an AlneRix.CYVOVOOutRun instance. The constructor fills the combo boxes and the symbol list,
' then loads candidate layers limited to point, polyline, polygon and multipoint types. Most input
' changes go through FillOkButton, which checks the form in a fixed order, enables cmdFinish only
' when every check passes and shows the first failure in labMessage. Changing the layer first
' reloads the label and Z field lists through FillCmbLabField. cmdFinish_Click reads the controls
' again, uses defaults for non-numeric entries, runs the export and reports through the shared
' ResultDialog.
Imports App

Public Class ExportToGoogleWizard

    ''' <summary>
    ''' Workspace directory joined with a table string; the constructor wraps it in the URL that
    ''' helpBrowser loads.
    ''' </summary>
    Dim helpFile As String
    ''' <summary>
    ''' Passed to LayerService.LoadLayers so only these geometry types are offered;
    ''' cmdInputLayer_Click repeats the same four types in its own filter, so a change here must be
    ''' made there as well.
    ''' </summary>
    Dim ValidGeoTypes As List(Of GeoCore.GeoType)

    Sub New()
        helpFile = AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
        InitializeComponent()
        ' This runs after InitializeComponent because helpBrowser only exists once the designer
        ' code has run.
        Dim helpUrl As String = StringTable.Lookup(26263) + helpFile + StringTable.Lookup(69455)
        helpBrowser.Navigate(helpUrl)
        ValidGeoTypes = New List(Of GeoCore.GeoType)
        ValidGeoTypes.Add(GeoCore.GeoType.Point)
        ValidGeoTypes.Add(GeoCore.GeoType.Polyline)
        ValidGeoTypes.Add(GeoCore.GeoType.Polygon)
        ValidGeoTypes.Add(GeoCore.GeoType.Multipoint)
        labMessage.Text = ""
        ' Offers 101 transparency values, 0 through 100 inclusive; the integer 0 is converted
        ' implicitly to the text "0", which is the first entry.
        For n = 0 To 100
            cmbTransp.Items.Add(CStr(n))
        Next
        cmbTransp.Text = 0


        ' cmbFill and cmbLine get the same nine colour strings that ColorFromText recognises.
        cmbZUnits.Items.Add(StringTable.Lookup(69508))
        Dim i2 = cmbZUnits.Items.Add(StringTable.Lookup(69521))
        cmbZUnits.Text = StringTable.Lookup(69508)
        Dim i3 = cmbZType.Items.Add(StringTable.Lookup(69530))
        Dim i4 = cmbZType.Items.Add(StringTable.Lookup(69547))
        cmbZType.Text = StringTable.Lookup(69530)
        cmbFill.Items.Add(StringTable.Lookup(7805))
        Dim i7 = cmbFill.Items.Add(StringTable.Lookup(7816))
        Dim i8 = cmbFill.Items.Add(StringTable.Lookup(7823))
        Dim i9 = cmbFill.Items.Add(StringTable.Lookup(7834))
        Dim i10 = cmbFill.Items.Add(StringTable.Lookup(7843))
        Dim i11 = cmbFill.Items.Add(StringTable.Lookup(7852))
        Dim i12 = cmbFill.Items.Add(StringTable.Lookup(7867))
        cmbFill.Items.Add(StringTable.Lookup(7880))
        Dim i14 = cmbFill.Items.Add(StringTable.Lookup(7891))
        ' The default fill is the string that ColorFromText maps to blue.
        cmbFill.Text = StringTable.Lookup(7834)

        Dim i15 = cmbLine.Items.Add(StringTable.Lookup(7805))
        Dim i16 = cmbLine.Items.Add(StringTable.Lookup(7816))
        Dim i17 = cmbLine.Items.Add(StringTable.Lookup(7823))
        Dim i18 = cmbLine.Items.Add(StringTable.Lookup(7834))
        cmbLine.Items.Add(StringTable.Lookup(7843))
        cmbLine.Items.Add(StringTable.Lookup(7852))
        cmbLine.Items.Add(StringTable.Lookup(7867))
        cmbLine.Items.Add(StringTable.Lookup(7880))
        Dim i23 = cmbLine.Items.Add(StringTable.Lookup(7891))
        ' The default line colour is the string that ColorFromText maps to gray.
        cmbLine.Text = StringTable.Lookup(7891)
        lstSymbols.SmallImageList = symbolImageList
        ' The second constructor argument is an index into symbolImageList, running from 0 to 11,
        ' so every item needs a matching image to show an icon.
        Dim List1 = New ListViewItem(StringTable.Lookup(69564), 0)
        Dim List2 = New ListViewItem(StringTable.Lookup(69581), 1)
        Dim List3 = New ListViewItem(StringTable.Lookup(69598), 2)
        Dim List4 = New ListViewItem(StringTable.Lookup(69613), 3)
        Dim List5 = New ListViewItem(StringTable.Lookup(69624), 4)
        Dim List6 = New ListViewItem(StringTable.Lookup(9993), 5)
        Dim List7 = New ListViewItem(StringTable.Lookup(69637), 6)
        Dim List8 = New ListViewItem(StringTable.Lookup(69654), 7)
        Dim List9 = New ListViewItem(StringTable.Lookup(69663), 8)
        Dim List10 = New ListViewItem(StringTable.Lookup(67876), 9)
        Dim List11 = New ListViewItem(StringTable.Lookup(69676), 10)
        Dim List12 = New ListViewItem(StringTable.Lookup(69683), 11)
        ' A width of -2 makes the ListView size the column to its header text.
        Dim c23 = lstSymbols.Columns.Add(StringTable.Lookup(69698), -2, HorizontalAlignment.Left)
        lstSymbols.Items.AddRange(New ListViewItem() {List1, List2, List3, List4, List5, List6, List7, List8, List9, List10, List11, List12})
        ' Runs last because LoadLayers needs ValidGeoTypes, which is filled above.
        FillCmbLayers()
    End Sub

    ''' <summary>
    ''' Lets the user browse for a layer that was not loaded at start-up. The dialog opens at the
    ''' remembered path and accepts only the four geometry types; the chosen layer is added to
    ''' cmbLay, selected and validated.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileItem As GeoCore.GeoFileItem
            Dim inputDlg As New GeoCore.Tools.ValbeLix
            Dim InputLayerName As String
            Dim InputPath As String

            InputPath = AppGlobals.Settings.inputDialogPath
            inputDlg.SetPath(InputPath)
            inputDlg.Filter = Function(x As GeoCore.Tools.FileItem) (x.GeoItem.GeoType = GeoCore.GeoType.Point Or x.GeoItem.GeoType = GeoCore.GeoType.Polyline Or x.GeoItem.GeoType = GeoCore.GeoType.Polygon Or x.GeoItem.GeoType = GeoCore.GeoType.Multipoint)

            Dim retDlg = inputDlg.ShowDialog()
            fileItem = inputDlg.GeoFileItem
            ' The dialog result is ignored: a cancel or an empty choice leaves GeoFileItem as
            ' Nothing, and the method returns before any setting is changed.
            If fileItem Is Nothing Then Exit Sub
            InputLayerName = fileItem.FullFeatureName
            ' For a FileGDB item the full file name is remembered, for other items its directory,
            ' so the next browse opens at that spot.
            If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)
            End If

            cmbLay.Items.Add(InputLayerName)
            Dim nlayersInput As Integer
            ' The index of the item just added is Count - 1; with three layers already listed, the
            ' new one gets index 3.
            nlayersInput = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = nlayersInput
            FillOkButton()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Picks the output file. On cancel, on an empty name or on an error, txtResult is cleared, and
    ''' FillOkButton then disables cmdFinish. The chosen directory is remembered in inputFilePath
    ''' for the next call.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            Dim retval As DialogResult
            FileSaveDialog.Filter = StringTable.Lookup(69074)
            FileSaveDialog.Title = StringTable.Lookup(67611)
            FileSaveDialog.FileName = ""
            FileSaveDialog.InitialDirectory = AppGlobals.Settings.inputFilePath
            retval = FileSaveDialog.ShowDialog()
            If retval = DialogResult.OK Then
                If FileSaveDialog.FileName <> String.Empty Then
                    Dim fName As String
                    fName = FileSaveDialog.FileName
                    txtResult.Text = fName
                    AppGlobals.Settings.inputFilePath = IO.Path.GetDirectoryName(fName)
                Else
                    txtResult.Text = String.Empty
                End If
            Else
                txtResult.Text = String.Empty
            End If
            FillOkButton()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub



    ''' <summary>
    ''' Reads every control again rather than trusting the earlier validation, and falls back to a
    ''' default wherever text is not numeric. Only after ResultDialog is dismissed is the wizard
    ''' closed.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim layerName As String
        layerName = cmbLay.Text

        Dim KMLPath As String
        KMLPath = txtResult.Text
        Dim DescrText As String
        DescrText = Me.txtDescription.Text
        Dim LabField As String
        LabField = Me.cmbLabelField.Text
        Dim transparency As Integer
        ' The trimmed text is converted implicitly to Integer; "35" gives 35, and a typed "12.5"
        ' is rounded to 12 by banker's rounding.
        If IsNumeric(Trim(cmbTransp.Text)) Then
            transparency = Trim(cmbTransp.Text)
        Else
            transparency = 0
        End If
        Dim ZType As String
        Dim ZField As String
        Dim ZConst As Double
        ZConst = 0
        ZField = String.Empty
        ' The option buttons are tested in order opZ, opField, opConst. If none is checked, a
        ' fourth type string is used. ZField stays empty unless cmbZ names an existing field of
        ' the layer, and ZConst stays 0 unless txtZ is numeric.
        If opZ.Checked Then
            ZType = StringTable.Lookup(13340)
        ElseIf opField.Checked Then
            ZType = StringTable.Lookup(51586)
            If cmbZ.Text.Length > 0 Then
                If FieldService.CheckFieldExistence(layerName, cmbZ.Text) Then
                    ZField = cmbZ.Text
                End If
            End If
        ElseIf opConst.Checked Then
            ZType = StringTable.Lookup(68701)
            If IsNumeric(Trim(Me.txtZ.Text)) Then
                ZConst = Trim(txtZ.Text)
            End If
        Else
            ZType = StringTable.Lookup(45055)
        End If
        Dim ZUnits As String
        ZUnits = cmbZUnits.Text
        Dim ZAsp As String
        ZAsp = cmbZType.Text

        Dim extrPol As Boolean
        extrPol = chkExtrude.Checked
        Dim FillCol As String
        FillCol = cmbFill.Text
        Dim LineCol As String
        LineCol = cmbLine.Text
        Dim LineWidth As Double
        ' A non-numeric width falls back to 1; txtLineWidth_TextChanged has already clamped
        ' numeric entries.
        If IsNumeric(Trim(txtLineWidth.Text)) Then
            LineWidth = Trim(txtLineWidth.Text)
        Else
            LineWidth = 1
        End If
        Dim showLabels As Boolean
        showLabels = chkLabels.Checked
        Dim Symbol As String
        Symbol = cmdSymbol.Text
        Dim Prec As Integer
        If IsNumeric(Trim(txtPrec.Text)) Then
            Prec = Trim(txtPrec.Text)
        Else
            ' This is the same table string that txtPrec_TextChanged writes for values below 2,
            ' converted implicitly to Integer.
            Prec = StringTable.Lookup(13307)
        End If
        Dim ResOK As Integer
        ResOK = outRun.ExportToGoogle(layerName, KMLPath, DescrText, LabField, transparency, ZType, ZField, ZConst, ZUnits, ZAsp, extrPol, FillCol, LineCol, LineWidth, showLabels, Symbol, 1, Prec)
        ' A return value of 0 counts as success. Any other value clears ResultStore.ResultPath and
        ' shows a different message.
        If ResOK = 0 Then
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The shared ResultDialog is placed at the wizard's top-left corner and given the wizard's
        ' owner, then shown modally.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        FillCmbLabField()
        FillOkButton()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        FillOkButton()
    End Sub
    ''' <summary>
    ''' The checks run in this order: the layer is not blank, the layer path is valid, the Z option
    ''' is available, the output path is not blank, the label field, and the height option. Each
    ''' failure sets labMessage, disables cmdFinish and returns, so the checks after it are skipped.
    ''' The opZ availability is updated only after both layer checks pass.
    ''' </summary>
    Private Sub FillOkButton()
        Dim InputName As String
        InputName = cmbLay.Text
        If Trim(InputName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim typeFilter As String = StringTable.Lookup(1586)
        If Not PathValidator.IsValidPath(InputName, typeFilter) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not LayerService.CheckForZ(InputName) Then
            ' Checking opNone raises CheckedChanged, so Op_CheckedChanged runs FillOkButton again,
            ' nested inside this call, before this run continues.
            If opZ.Checked Then
                opNone.Checked = True
            End If
            opZ.Enabled = False
        Else
            opZ.Enabled = True
        End If


        Dim DBName As String
        DBName = Me.txtResult.Text
        If Trim(DBName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(65290)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' A label field is required: an empty entry and a name the layer lacks give different
        ' messages.
        If cmbLabelField.Text.Length > 0 Then
            If Not FieldService.CheckFieldExistence(InputName, cmbLabelField.Text) Then
                labMessage.Text = StringTable.Lookup(69193)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(69268)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' opZ needs no further check because the block above has already made sure the layer has Z
        ' values. The none option needs nothing either.
        If opZ.Checked Then
        ElseIf opField.Checked Then
            If cmbZ.Text.Length > 0 Then
                If Not FieldService.CheckFieldExistence(InputName, cmbZ.Text) Then
                    labMessage.Text = StringTable.Lookup(69311)
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = StringTable.Lookup(69378)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        ElseIf opConst.Checked Then
            If Not IsNumeric(Trim(txtZ.Text)) Then
                labMessage.Text = StringTable.Lookup(69413)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            'Do nothing
        End If

        ' Reached only when every check has passed.
        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub

    Private Sub cmbLabelField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLabelField.SelectedIndexChanged
    End Sub

    Private Sub cmbZ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZ.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Handles both events, so picking an item from the list can run FillOkButton twice.
    ''' </summary>
    Private Sub cmbLabelField_TextChanged(sender As Object, e As EventArgs) Handles cmbLabelField.TextChanged, cmbLabelField.SelectedIndexChanged
        FillOkButton()
    End Sub

    Private Sub cmbZ_TextChanged(sender As Object, e As EventArgs) Handles cmbZ.TextChanged, cmbZ.SelectedIndexChanged
        FillOkButton()
    End Sub
    Private Sub FillCmbLayers()
        Dim tabs As New Collection
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop runs from 1 to
            ' Count. Any exception is shown in a message box and leaves cmbLay with whatever was
            ' already added.
            tabs = LayerService.LoadLayers(ValidGeoTypes)
            ' A Nothing or empty result leaves cmbLay with no entries; cmdInputLayer can still add
            ' a layer.
            If tabs Is Nothing Then Return
            If tabs.Count <= 0 Then Return
            Dim lay As Integer = tabs.Count
            Dim i = 1
            Dim n As Integer
            Do While i <= lay
                n = cmbLay.Items.Add(tabs(i))
                i += 1
            Loop
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' A blank layer name returns before anything is cleared, so the previous field lists stay.
    ''' Otherwise both lists are rebuilt from GetFieldNamesList, using a different filter string for
    ''' each. If the first call returns Nothing, the method exits and cmbZ stays empty.
    ''' </summary>
    Private Sub FillCmbLabField()
        Dim InputName As String
        InputName = cmbLay.Text
        If InputName.Length = 0 Then Return
        cmbLabelField.Items.Clear()
        cmbZ.Items.Clear()
        ' Clearing the text raises TextChanged on each box, which runs FillOkButton while the
        ' lists are still being rebuilt.
        cmbLabelField.Text = ""
        cmbZ.Text = ""
        Dim List1 As List(Of String)
        List1 = FieldService.GetFieldNamesList(InputName, StringTable.Lookup(8196), False)
        If List1 Is Nothing Then
            Exit Sub
        Else
            For Each field In List1
                Dim n = cmbLabelField.Items.Add(field)
            Next
        End If

        List1 = FieldService.GetFieldNamesList(InputName, StringTable.Lookup(8183), False)
        If List1 Is Nothing Then
            Exit Sub
        Else
            For Each field In List1
                Dim n = cmbZ.Items.Add(field)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shows only the input the chosen height option needs: cmbZ for a field, txtZ for a constant,
    ''' and neither for opZ or none. When the selection moves, both the unchecked and the newly
    ''' checked button raise the event, so this runs twice.
    ''' </summary>
    Private Sub Op_CheckedChanged(sender As Object, e As EventArgs) Handles _
    opNone.CheckedChanged, opConst.CheckedChanged, opField.CheckedChanged, opZ.CheckedChanged
        If opZ.Checked Then
            cmbZ.Visible = False
            txtZ.Visible = False
        ElseIf opField.Checked Then
            cmbZ.Visible = True
            txtZ.Visible = False
        ElseIf opConst.Checked Then
            cmbZ.Visible = False
            txtZ.Visible = True
        Else
            cmbZ.Visible = False
            txtZ.Visible = False
        End If
        FillOkButton()
    End Sub

    Private Sub cmbFill_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFill.SelectedIndexChanged
        Me.panFill.BackColor = ColorFromText(cmbFill.Text)
    End Sub

    Private Sub cmbLine_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLine.SelectedIndexChanged
        Me.panLine.BackColor = ColorFromText(cmbLine.Text)
    End Sub
    ''' <summary>
    ''' Case expressions are compared in order and the first match wins. Any text outside the nine
    ''' strings, including text the user typed, falls through to blue.
    ''' </summary>
    Private Function ColorFromText(ColText As String) As Color
        Select Case ColText
            Case StringTable.Lookup(7880)
                Return Color.Black
            Case StringTable.Lookup(7891)
                Return Color.Gray
            Case StringTable.Lookup(7816)
                Return Color.Red
            Case StringTable.Lookup(7823)
                Return Color.Green
            Case StringTable.Lookup(7834)
                Return Color.Blue
            Case StringTable.Lookup(7843)
                Return Color.Cyan
            Case StringTable.Lookup(7852)
                Return Color.Magenta
            Case StringTable.Lookup(7867)
                Return Color.Yellow
            Case StringTable.Lookup(7805)
                Return Color.White
        End Select
        Return Color.Blue

    End Function

    Private Sub txtZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZ.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim KeyChar As Char = e.KeyChar
        ' The filter's result becomes e.Handled, so a True result drops the key.
        e.Handled = NativeMethods.FilterKeyChar(tb, KeyChar, False)
    End Sub

    Private Sub txtZ_TextChanged(sender As Object, e As EventArgs) Handles txtZ.TextChanged
        FillOkButton()
    End Sub

    Private Sub txtLineWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLineWidth.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim KeyChar As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, KeyChar, False)
    End Sub

    ''' <summary>
    ''' Clamps numeric widths: below 0.3 the text is replaced with one table string, above 4 with
    ''' another. Writing Text raises this event again for the replacement, while values from 0.3 to
    ''' 4 stay as typed.
    ''' </summary>
    Private Sub txtLineWidth_TextChanged(sender As Object, e As EventArgs) Handles txtLineWidth.TextChanged
        If IsNumeric(Trim(txtLineWidth.Text)) Then
            Dim lw As Double
            lw = Trim(txtLineWidth.Text)
            If lw < 0.3 Then
                txtLineWidth.Text = StringTable.Lookup(69448)
            ElseIf lw > 4 Then
                txtLineWidth.Text = StringTable.Lookup(13316)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overlays the symbol list on the button with the same width and a height of 50 scaled by
    ''' DefaultScale. A choice then becomes the button text, which cmdFinish_Click sends as the
    ''' symbol.
    ''' </summary>
    Private Sub cmdSymbol_Click(sender As Object, e As EventArgs) Handles cmdSymbol.Click
        lstSymbols.Location = New Point(cmdSymbol.Location.X, cmdSymbol.Location.Y)
        lstSymbols.Width = cmdSymbol.Width
        lstSymbols.Height = 50 * ProductConstants.DefaultScale
        lstSymbols.Visible = True
        lstSymbols.BringToFront()
    End Sub

    Private Sub lstSymbols_Click(sender As Object, e As EventArgs) Handles lstSymbols.Click
        ' Copies the first selected item's text to the button and hides the list again.
        Dim selc = lstSymbols.SelectedItems(0)
        cmdSymbol.Text = selc.Text()
        lstSymbols.Visible = False
    End Sub

    Private Sub txtPrec_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPrec.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim KeyChar As Char = e.KeyChar
        ' Uses the integer-only filter, unlike txtZ and txtLineWidth.
        e.Handled = NativeMethods.FilterIntegerKeyChar(tb, KeyChar)
    End Sub

    ''' <summary>
    ''' Keeps the precision between 2 and 10: "1" is replaced with the same string cmdFinish_Click
    ''' uses as its default, and "12" with another table string.
    ''' </summary>
    Private Sub txtPrec_TextChanged(sender As Object, e As EventArgs) Handles txtPrec.TextChanged
        If IsNumeric(Trim(txtPrec.Text)) Then
            Dim p As Double
            p = Trim(txtPrec.Text)
            If p < 2 Then
                txtPrec.Text = StringTable.Lookup(13307)
            ElseIf p > 10 Then
                txtPrec.Text = StringTable.Lookup(66669)
            End If
        End If
    End Sub
End Class
