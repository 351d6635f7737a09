' Collects a polyline input layer, an output location, a station distance, a side choice and a
' tolerance, then runs a points-along-polylines operation and reports the outcome in a shared
' result dialog. The constructor opens help in a browser, limits the layer list to polylines and
' fills the combo. Each edit to the layer, output, station or tolerance fields calls
' controlsChanged, which disables Finish whenever one of its checks fails. The two browse buttons
' store their last folder in AppGlobals.Settings. Once Finish runs, the form closes and disposes
' itself on every path.
Option Explicit On
Option Strict On
Option Infer Off
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class PointsOnPolylinesWizard

    ''' <summary>
    ''' This field is built before the constructor body runs, from the workspace directory and a
    ''' table string; the constructor then wraps it in two more table strings to form the help URL.
    ''' </summary>
    Dim helpPath As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)

    ''' <summary>
    ''' Holds the geometry types passed to LayerService.LoadLayers; only Polyline is added, which
    ''' matches the isInputLayer filter used by the browse dialog.
    ''' </summary>
    Private geoTypeFilter As List(Of GeoType)
    Public Sub New()


        'This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim fullUrl As String = StringTable.Lookup(26263) + helpPath + StringTable.Lookup(79894)
        helpBrowser.Navigate(fullUrl)

        geoTypeFilter = New List(Of GeoType)
        geoTypeFilter.Add(GeoType.Polyline)
        labMessage.Text = ""
        ' geoTypeFilter must be built before this call, because fillLayers passes it to
        ' LayerService.LoadLayers.
        fillLayers()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try

            Dim iLay As Integer
            Dim sLayName As String
            Dim fileDialog As ValbeLix = New ValbeLix


            Dim initDirectory As String
            initDirectory = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(initDirectory)
            ' The dialog lists only items whose geometry is Polyline; a cancelled or empty choice
            ' gives a Nothing GeoFileItem and the handler exits with nothing changed.
            fileDialog.Filter = New Predicate(Of FileItem)(AddressOf isInputLayer)

            fileDialog.ShowDialog()

            Dim geofi As GeoFileItem

            geofi = fileDialog.GeoFileItem
            If geofi Is Nothing Then Exit Sub


            sLayName = geofi.FullFeatureName
            ' For a file geodatabase the stored path is the database itself, so the next dialog
            ' opens inside it; for other types it is the containing folder.
            If geofi.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geofi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geofi.FullFileName)
            End If

            ' The chosen layer is appended, even if it is already listed, and then selected, which
            ' updates cmbLay.Text.
            iLay = cmbLay.Items.Add(sLayName)

            iLay = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = iLay

            controlsChanged()
        Catch ex As Exception
            Dim response As MsgBoxResult
            response = MsgBox(ex.Message)
        End Try
    End Sub
    Private Function isInputLayer(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polyline)
    End Function

    Private Function isResultLayer(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output cannot be picked until an input layer name is present.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If


            Dim fileDialog As ValbeLix = New ValbeLix
            Dim initDirectory As String
            initDirectory = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(initDirectory)
            fileDialog.Filter = New Predicate(Of FileItem)(AddressOf isResultLayer)
            Dim geofi As GeoFileItem
            ' Save returns Nothing when no target is chosen; that path passes an empty string to
            ' BuildResultPath.
            geofi = fileDialog.Save
            Dim firstPart As String
            If geofi IsNot Nothing Then
                If geofi.FileType = GeoFileType.FileGDB Then
                    ' For a geodatabase the target is the database path joined to the layer name
                    ' by a table separator; for a shapefile it is the file path alone.
                    firstPart = geofi.FullFileName & StringTable.Lookup(5310) & geofi.LayerName
                    AppGlobals.Settings.outputDialogPath = geofi.FullFileName
                Else
                    firstPart = geofi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geofi.FullFileName)
                End If
                Dim resultName As String = firstPart
                Dim newLayer As Boolean
                ' When IsValidPath accepts the name, IsLayerFileValid is also checked; if that
                ' fails the user is told and the name is emptied before the result path is built.
                newLayer = PathValidator.IsValidPath(resultName, StringTable.Lookup(1586))

                If newLayer = True Then
                    Dim fileExists As Boolean
                    fileExists = LayerService.IsLayerFileValid(firstPart)
                    If fileExists = False Then
                        MsgBox(StringTable.Lookup(45431) & firstPart)
                        firstPart = String.Empty
                    End If
                End If

            Else
                firstPart = String.Empty
            End If

            ' Whatever firstPart holds, including empty, goes through BuildResultPath into
            ' txtResult, whose TextChanged handler also revalidates.
            Dim result As String = LayerService.BuildResultPath(firstPart)
            txtResult.Text = result
            controlsChanged()

        Catch ex As Exception
            Dim response As MsgBoxResult
            response = MsgBox(ex.Message)
            ' Clearing the output on failure leaves Finish disabled, since an empty result fails
            ' controlsChanged.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim ow As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim fi As String
        fi = cmbLay.Text
        Dim resultLayer As String
        resultLayer = txtResult.Text

        Dim isValid As Boolean
        Dim errMessage As String = ""
        ' The input name is checked again here; on failure the error text is shown in the shared
        ' result dialog placed over this form, and the form closes without running the operation.
        isValid = InputValidator.CheckLayerSelection(fi, errMessage, "")
        If isValid = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim result As DialogResult
            result = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim tolerance As Double
        tolerance = Convert.ToDouble(Trim(txtTolerance.Text))

        Dim lineSegment As Double
        lineSegment = Convert.ToDouble(txtStationDist.Text)

        ' opSide0 maps to "None", opSide1 to "Left" and any other state to "Right"; these strings
        ' are passed unchanged to PointsAlongPolylines.
        Dim side As String
        If opSide0.Checked = True Then
            side = "None"
        ElseIf opSide1.Checked = True Then
            side = "Left"
        Else
            side = "Right"
        End If


        Dim nGen As Integer
        nGen = ow.PointsAlongPolylines(fi, resultLayer, lineSegment, side, tolerance)
        ' A return of 0 saves the output path to ResultStore, and any other value clears
        ' ResultStore.ResultPath; each branch sets a different message.
        If nGen = 0 Then
            ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If


        ' The result dialog is placed at this form's top-left corner, given the same owner and
        ' shown modally before this form closes and disposes.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result2 As DialogResult
        result2 = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Left empty; revalidation on selection is done through cmbLay_TextChanged.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        controlsChanged()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        controlsChanged()
    End Sub
    ''' <summary>
    ''' Each failing check writes its message to labMessage, disables Finish and exits, so only the
    ''' first failure is shown.
    ''' </summary>
    Private Sub controlsChanged()
        Dim layerName As String = cmbLay.Text
        ' Checks run in order: input present, input valid, output present, station ratio, then tolerance.
        ' Finish is enabled only if all pass.
        If Trim(layerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim resLay As String = txtResult.Text
        ' The same validator and format string are used for the output name in cmdResult_Click.
        Dim validLayer As Boolean = PathValidator.IsValidPath(layerName, StringTable.Lookup(1586))
        If validLayer = False Then '  non è un'input layer valido
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(resLay).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed only after input and output are present and the input
        ' passes validation.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layerName)

        If IsNumeric(Trim(txtStationDist.Text)) Then
            Dim sDist As Double = Convert.ToDouble(Trim(txtStationDist.Text))
            ' The station value must lie between 0 and 1 inclusive; for example 0.25 passes, while
            ' 1.5 and -0.1 fail with the same message as non-numeric text.
            If sDist < 0 Or sDist > 1 Then
                labMessage.Text = StringTable.Lookup(79783)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(79783)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            ' Only the numeric form is checked, so any numeric tolerance passes, negative values
            ' included.
            labMessage.Text = "Tolerance must be a number."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub
    Private Sub fillLayers()
        ' This empty Collection is replaced by the result of LoadLayers.
        Dim col As Collection = New Microsoft.VisualBasic.Collection
        Try
            col = LayerService.LoadLayers(geoTypeFilter)
            ' A missing or empty list leaves the combo empty. Exceptions are shown in a message box,
            ' and the form still opens.
            If col Is Nothing Then Exit Sub
            If col.Count <= 0 Then Exit Sub

            Dim n As Integer
            Dim nLayers As Integer
            Dim addedIndex As Integer

            nLayers = col.Count
            ' Collection indexes start at 1, hence the loop from 1 to Count; items are appended in
            ' collection order.
            For n = 1 To nLayers
                addedIndex = cmbLay.Items.Add(col.Item(n))
            Next n
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txt As TextBox
        Dim c As Char
        txt = CType(sender, TextBox)
        c = e.KeyChar
        ' FilterKeyChar decides for each key whether the keystroke is suppressed; both numeric
        ' fields call it with the same False flag.
        e.Handled = NativeMethods.FilterKeyChar(txt, c, False)
    End Sub
    Private Sub txtStationDist_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtStationDist.KeyPress
        Dim txt As TextBox
        Dim c As Char
        txt = CType(sender, TextBox)
        c = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(txt, c, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' Tolerance edits revalidate, so Finish follows the current numeric state of this field.
        controlsChanged()
    End Sub

    ''' <summary>
    ''' Station edits revalidate, as tolerance edits do.
    ''' </summary>
    Private Sub txtStationDist_TextChanged(sender As Object, e As EventArgs) Handles txtStationDist.TextChanged
        controlsChanged()
    End Sub


End Class
