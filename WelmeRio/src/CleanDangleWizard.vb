' Runs a wizard that removes dangles from a polyline layer: the user picks an input line layer and
' an output location, sets a dangle tolerance and a fuzzy tolerance, then runs the clean. The
' constructor loads the polyline layers into the layer combo. Every edit to the input, output or
' tolerance fields re-runs CheckitemsInCombo, which decides whether Finish is enabled. Changing
' the input layer also resets the fuzzy tolerance to that layer's default. Finish checks the input
' layer again, runs CleanDangles, records the output path on success and shows the shared result
' dialog before closing and disposing the wizard.
Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports App
Imports System.IO
Imports System.Windows.Forms
Public Class CleanDangleWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is already built when New
    ''' navigates the help browser to it.
    ''' </summary>
    Dim sHelpFilePath As String = App.AppContext.Workspace.Info.DirectoryPath & "Help\EnvironmentTools\WizardControls\cleanDangleWizard.htm"

    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; only Polyline is added, so the combo is
    ''' filled with line layers only.
    ''' </summary>
    Private m_availGeoTypes As List(Of GeoCore.GeoType)
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim sHelpFileLocation As String = "file://" + sHelpFilePath + "#Top"
        ' The "#Top" anchor opens the help page scrolled to its start.
        helpBrowser.Navigate(sHelpFileLocation)

        'Define what layers should be displayed in which comboxes
        m_availGeoTypes = New List(Of GeoType)
        'Line Layers
        m_availGeoTypes.Add(GeoType.Polyline)
        ' The message is cleared before the combo is filled. Selection events can later run
        ' CheckitemsInCombo and set it again.
        labMessage.Text = ""
        fillCombos()
    End Sub
    ''' <summary>
    ''' Lets the user browse for an input layer that is not yet in the combo. The layer is added to
    ''' the combo and selected, and its folder is remembered for the next browse.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim sLayer As String
            Dim sFileDialog As New ValbeLix

            Dim sInitialDir As String = AppGlobals.Settings.inputDialogPath
            sFileDialog.SetPath(sInitialDir)
            ' Only polyline items are offered, matching the geometry type used to fill the combo.
            sFileDialog.Filter = AddressOf LayerPolylineFilter
            Dim res As DialogResult = sFileDialog.ShowDialog

            Dim sFileItem As GeoFileItem = sFileDialog.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem as Nothing, so the combo and the saved path
            ' stay unchanged.
            If sFileItem Is Nothing Then
                Exit Sub
            End If
            sLayer = sFileItem.FullFeatureName

            ' For a file geodatabase the database path itself is remembered, so the next dialog
            ' opens inside it. For other files the parent folder is remembered.
            If sFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = sFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(sFileItem.FullFileName)
            End If

            Dim iIndex As Integer = LayerComboBox.Items.Add(sLayer)
            'The index of the new item in the combo is the items.count-1
            iIndex = LayerComboBox.Items.Count - 1
            ' Selecting the new item changes the combo text, which raises TextChanged. That resets
            ' the fuzzy tolerance and re-validates.
            LayerComboBox.SelectedIndex = iIndex 'The index of the new item

            ' Runs the check directly as well, so validation happens here even when the selection
            ' does not change.
            CheckitemsInCombo()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The input dialog lists only line items.
    ''' </summary>
    Private Function LayerPolylineFilter(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function
    ''' <summary>
    ''' Output filter for the save dialog: accepts file geodatabase items and shapefiles only.
    ''' </summary>
    Private Function FileOrGDBlayerFilter(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Chooses the output location. An input layer must be chosen first.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If LayerComboBox.Text = String.Empty Then
                Dim msg As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim sLayer As String
            Dim bShapeFileOTF As Boolean
            Dim bValidShapeFileOutput As Boolean

            Dim sFileDialog As New ValbeLix

            Dim sInitialDir As String = AppGlobals.Settings.outputDialogPath
            sFileDialog.SetPath(sInitialDir)
            sFileDialog.Filter = AddressOf FileOrGDBlayerFilter
            Dim fileItem As GeoFileItem = sFileDialog.Save

            ' A cancelled save dialog leaves sLayer empty, but the code still calls
            ' BuildResultPath and writes the result into txtResult.
            If fileItem Is Nothing Then
                sLayer = String.Empty
            Else
                If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase output is built from the database path and the layer name,
                    ' joined by a string-table entry.
                    sLayer = fileItem.FullFileName & StringTable.Lookup(5310) & fileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    sLayer = fileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
                End If

                ' The existing-layer check runs only when the path passes PathValidator. If the
                ' layer check fails, the user is told and the output is cleared. A path that fails
                ' PathValidator is kept as it is.
                bShapeFileOTF = PathValidator.IsValidPath(sLayer, StringTable.Lookup(1586))
                If bShapeFileOTF = True Then
                    bValidShapeFileOutput = LayerService.IsLayerFileValid(sLayer)
                    If bValidShapeFileOutput = False Then
                        MsgBox(StringTable.Lookup(45431) & sLayer)
                        sLayer = String.Empty
                    End If
                End If
            End If

            Dim sResultLayer As String = LayerService.BuildResultPath(sLayer)
            ' Setting txtResult raises its TextChanged event, which re-validates the form.
            txtResult.Text = sResultLayer

            CheckitemsInCombo()


        Catch ex As Exception
            Dim msg As MsgBoxResult = MsgBox(ex.Message)
            ' Any failure clears the output, which leaves Finish disabled through
            ' CheckitemsInCombo.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim strInputFullFeatureName As String = LayerComboBox.Text
        Dim strOutputFullFeatureName As String = txtResult.Text

        'Get required parameters
        Dim strInputLayerCoordinateSystem As String = ""
        ' If the input layer fails this check, the result dialog shows
        ' strInputLayerCoordinateSystem as its message and the wizard closes without cleaning.
        If Not InputValidator.CheckLayerSelection(strInputFullFeatureName, strInputLayerCoordinateSystem, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = strInputLayerCoordinateSystem
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        'Get the distance value
        Dim dDangleTol As Double
        ' A non-numeric dangle tolerance leaves dDangleTol at 0. CheckitemsInCombo normally keeps
        ' Finish disabled unless the value is numeric and above zero. The string is converted to
        ' Double implicitly.
        If IsNumeric(Trim$(txtDangleTol.Text)) Then
            dDangleTol = Trim$(txtDangleTol.Text)
        End If
        Dim dFuzzyResolution As Double

        ' A blank or non-numeric fuzzy tolerance falls back to the input layer's default. For
        ' example, an empty box uses GetDefaultFuzzyTolerance(input).
        If IsNumeric(Trim$(txtTolerance.Text)) Then
            dFuzzyResolution = Trim$(txtTolerance.Text)
        Else
            dFuzzyResolution = LayerService.GetDefaultFuzzyTolerance(strInputFullFeatureName)
        End If
        Dim bChkNearest As Boolean = chkNearest.Checked

        'THE ACTUAL CALL TO THE ADVANCED EDITING
        Dim nRes As Integer = outRun.CleanDangles(strInputFullFeatureName, strOutputFullFeatureName, dDangleTol, bChkNearest, dFuzzyResolution)

        'Display the result
        If nRes = 0 Then
            ' A zero return is treated as success: the output path is saved. Any other value
            ' clears ResultPath and shows the failure text.
            ResultStore.SaveResultPath(strOutputFullFeatureName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The result dialog opens modally at the wizard's top-left corner with the same owner. The
        ' wizard closes and disposes only after that dialog is dismissed.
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

    Private Sub LayerComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Any change to the input text, whether typed or selected, overwrites txtTolerance with the
    ''' new layer's default before validating.
    ''' </summary>
    Private Sub LayerComboBox_TextChanged(sender As Object, e As EventArgs) Handles LayerComboBox.TextChanged
        resetFuzzyTextBox()
        CheckitemsInCombo()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckitemsInCombo()
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, which sets labMessage and
    ''' disables Finish. If every check passes, the message is cleared and Finish is enabled. For
    ''' example, a valid input with an empty output shows the 45796 message, and a dangle tolerance
    ''' of "0" or "-2" shows the 97977 message. The fuzzy tolerance is not checked here.
    ''' </summary>
    Private Sub CheckitemsInCombo()
        'Valid names for input layers (shapefiles, featureclasses, no spaces...)
        Dim sLayer As String
        sLayer = LayerComboBox.Text
        If Trim$(sLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Validate the text in the combo
        Dim bValidShapfileNameInput As Boolean = PathValidator.IsValidPath(sLayer, StringTable.Lookup(1586))
        If bValidShapfileNameInput = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Update units
        Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(sLayer)
        Me.lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(sLayer)

        Dim sResultLayer As String = txtResult.Text
        If Trim$(sResultLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Validation for dangle tolerance
        If IsNumeric(Trim$(txtDangleTol.Text)) = True Then
            Dim dVal As Double = Convert.ToDouble(Trim$(txtDangleTol.Text))
            ' Only a tolerance strictly above zero passes.
            If dVal <= 0 Then
                labMessage.Text = StringTable.Lookup(97977)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(97977)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmdLayTolerance_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub cmdLayTolerance_Click_1(sender As Object, e As EventArgs)

    End Sub


    Private Sub cmbLayResolution_SelectedIndexChanged(sender As Object, e As EventArgs)
        CheckitemsInCombo()
    End Sub

    Private Sub cmbLayTolerance_SelectedIndexChanged(sender As Object, e As EventArgs)
        CheckitemsInCombo()
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        CheckitemsInCombo()
    End Sub

    ''' <summary>
    ''' Does nothing for an empty or invalid input. Otherwise, writing the default tolerance raises
    ''' txtTolerance_TextChanged, which re-validates.
    ''' </summary>
    Private Sub resetFuzzyTextBox()
        Dim sLayer As String = LayerComboBox.Text
        If Trim$(sLayer).Length = 0 Then
            Exit Sub
        End If
        'Validate the text in the combo
        Dim bValidShapfileNameInput As Boolean = PathValidator.IsValidPath(sLayer, StringTable.Lookup(1586))
        If bValidShapfileNameInput = False Then
            Exit Sub
        End If
        txtTolerance.Text = LayerService.GetDefaultFuzzyTolerance(sLayer).ToString
    End Sub

    Private Sub cmbResetFuzzy_Click(sender As Object, e As EventArgs) Handles cmbResetFuzzy.Click
        resetFuzzyTextBox()
    End Sub

    ''' <summary>
    ''' LoadLayers returns a Visual Basic Collection, which is 1-based, so the loop runs from 1 to
    ''' Count. The empty Collection created here is replaced by that result.
    ''' </summary>
    Private Sub fillCombos()
        Dim av As New Collection
        Try
            av = LayerService.LoadLayers(m_availGeoTypes)

            ' Nothing means loading failed. The combo is left empty and the user must browse for a
            ' layer.
            If av Is Nothing Then Exit Sub 'Error filling layers
            If av.Count > 0 Then
                'Fill all available layers in the layer combo
                For i As Integer = 1 To av.Count
                    LayerComboBox.Items.Add(av(i))
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim sender1 As TextBox
        Dim e1 As Char
        sender1 = CType(sender, TextBox)
        e1 = e.KeyChar
        ' FilterKeyChar's result goes into e.Handled. True suppresses the typed character, so only
        ' keys it accepts reach the box.
        e.Handled = NativeMethods.FilterKeyChar(sender1, e1, False)
    End Sub
    Private Sub txtDangleTol_TextChanged(sender As Object, e As EventArgs) Handles txtDangleTol.TextChanged
        CheckitemsInCombo()
    End Sub


    Private Sub txtDangleTol_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDangleTol.KeyPress
        Dim sender1 As TextBox
        Dim e1 As Char
        sender1 = CType(sender, TextBox)
        e1 = e.KeyChar
        ' Uses the same key filter as txtTolerance, so both tolerance boxes accept the same
        ' characters.
        e.Handled = NativeMethods.FilterKeyChar(sender1, e1, False)
    End Sub
End Class
