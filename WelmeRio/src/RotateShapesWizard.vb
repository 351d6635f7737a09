' A Windows Forms wizard that gathers an input layer, an output path, X/Y factors and a reference
' point (a point layer or X/Y coordinates), then runs a shift or scale operation and shows the
' shared result dialog. The mode word passed to the constructor picks the help page, the labels,
' the validation branch and the operation that runs. Every edit to the inputs calls finish(),
' which re-checks the whole form and enables Finish only when all checks pass. Both layer pickers
' save their last folder in the shared input dialog path, and EtStrings supplies the mode words
' and message keys.
Imports System.IO
Imports GeoCore
Imports GeoCore.Tools
Public Class RotateShapesWizard
    ''' <summary>
    ''' Built once per instance from the workspace folder; the constructor appends the help file
    ''' name.
    ''' </summary>
    Dim helpPath As String = App.AppContext.Workspace.Info.DirectoryPath + "\helps\"
    ''' <summary>
    ''' geoTypes feeds the input combo through LoadLayers and refTypes feeds the reference combo;
    ''' neither list changes after the constructor.
    ''' </summary>
    Dim geoTypes, refTypes As List(Of GeoType)
    ''' <summary>
    ''' Mode word compared with TransStr and ScaleStr in the constructor, finish and
    ''' cmdFinish_Click; any other value gets the scale checks in finish and runs neither operation.
    ''' </summary>
    Dim sF As String

    Public Sub New(ByVal sFun As String)

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

        Dim hF As String
        sF = sFun
        ' Only TransStr gets Transform.html; every other mode word, including one that is neither
        ' constant, gets Scale.html.
        If sF = EtStrings.TransStr Then hF = helpPath + "Transform.html" Else hF = helpPath + "Scale.html"
        helpBrowser.Navigate("file://" + hF)


        ' Shift mode takes a single amount, so the Y label and box are hidden; txtDY is still read
        ' later and keeps whatever text it holds.
        If sF = EtStrings.TransStr Then
            Label3.Text = "Сдвиг по оси X:"
            Label4.Visible = False
            txtDY.Visible = False
            Me.Text = "Сдвиг"
        ElseIf sF = EtStrings.ScaleStr Then
            Label3.Text = "Коэф. по оси X:"
            Label4.Visible = True
            txtDY.Visible = True
            Me.Text = "Масштаб"
        End If

        'Список поддерживаемых типов входных слоев
        geoTypes = New List(Of GeoType)
        geoTypes.Add(GeoType.Polygon)
        geoTypes.Add(GeoType.Polyline)
        geoTypes.Add(GeoType.Polygon)
        geoTypes.Add(GeoType.Point)

        'Список поддерживаемых типов ссылочных слоев
        refTypes = New List(Of GeoType)
        ' Reference layers are point layers only, the same rule pFilterReference applies in the
        ' browse dialog.
        refTypes.Add(GeoType.Point)

        labMessage.Text = ""

        ' Both fills must run after geoTypes and refTypes are built, because they pass those lists
        ' to LoadLayers.
        FillLayer()

        FillRefLayer()

    End Sub

    '----------------------------Заполнение входных слоев
    Private Sub FillLayer()
        ' The empty Collection is replaced by the LoadLayers result; the VB Collection is 1-based,
        ' so the loop runs from 1 to Count.
        Dim lays As New Collection
        Try
            ' Any failure here is shown in a message box and leaves the combo empty or partly
            ' filled.
            lays = App.LayerService.LoadLayers(geoTypes)

            If lays IsNot Nothing Then
                If lays.Count > 0 Then
                    For i As Integer = 1 To lays.Count
                        cmbLay.Items.Add(lays.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the layer browser in the shared input folder, filtered by pFilterLayers; a chosen
    ''' layer is added to cmbLay, selected, and the form is re-validated.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Dim it As GeoFileItem
        Dim ln As String
        Dim k As Integer

        Try
            Dim fileBrowser As New ValbeLix
            Dim dir As String = App.AppGlobals.Settings.inputDialogPath
            fileBrowser.SetPath(dir)
            fileBrowser.Filter = AddressOf pFilterLayers
            fileBrowser.ShowDialog()
            it = fileBrowser.GeoFileItem

            ' Cancelling the browser leaves the combo and the saved folder unchanged.
            If it Is Nothing Then Exit Sub

            ln = it.FullFeatureName ' начальное значение

            ' For MapInfo items the full file name itself is saved as the start path, for others
            ' its directory; cmdRefLayer_Click reads and writes the same setting.
            If it.FileType = GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = it.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(it.FullFileName)
            End If

            k = cmbLay.Items.Add(ln)
            ' k is reset to the last index, so the appended item is the one selected when the
            ' combo adds items at the end.
            k = cmbLay.Items.Count - 1
            ' Changing the selection changes the combo text, which already fires
            ' cmbLay_TextChanged and finish; the explicit call below repeats the check.
            cmbLay.SelectedIndex = k

            finish()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Same geometry types as geoTypes: polygon, polyline and point.
    ''' </summary>
    Private Function pFilterLayers(fi As FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Polygon Or _
            fi.GeoItem.GeoType = GeoType.Polyline Or _
            fi.GeoItem.GeoType = GeoType.Polygon Or _
            fi.GeoItem.GeoType = GeoType.Point
    End Function


    ''' <summary>
    ''' The save browser offers only MapInfo and shapefile targets.
    ''' </summary>
    Private Function ptFilterResult(fi As FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoFileType.MapInfo Or _
            fi.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output is chosen only after an input layer is named.
            If cmbLay.Text = String.Empty Then
                Dim lll As MsgBoxResult
                lll = MsgBox(EtStrings.LayerInNotDefinedString, , EtStrings.AttentionString)
                Exit Sub
            End If

            Dim fn As String
            Dim sameFileFromAvoid As Boolean = False

            Dim fileBrowser As New ValbeLix
            Dim dir As String = App.AppGlobals.Settings.outputDialogPath
            fileBrowser.SetPath(dir)
            fileBrowser.Filter = AddressOf ptFilterResult
            Dim it As GeoFileItem = fileBrowser.Save

            If it Is Nothing Then
                fn = String.Empty
            Else
                If it.FileType = GeoFileType.MapInfo Then
                    ' MapInfo targets use the feature name as the output name, other types the
                    ' full file name; the saved output folder follows the same rule as the input
                    ' pickers.
                    fn = it.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = it.FullFileName
                Else
                    fn = it.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(it.FullFileName)
                End If

                ' When PathValidator accepts fn, the layer file must also pass IsLayerFileValid;
                ' otherwise the user is told and fn is cleared.
                sameFileFromAvoid = App.PathValidator.IsValidPath(fn, EtStrings.TabFileExtension)

                If sameFileFromAvoid = True Then
                    If Not App.LayerService.IsLayerFileValid(fn) Then
                        MsgBox(EtStrings.CannotDeleteFileString + vbCrLf + fn)
                        fn = String.Empty
                    End If
                End If
            End If

            ' When the dialog was cancelled or the file was rejected, fn is empty here and the
            ' earlier output choice is kept.
            If fn = String.Empty Then Exit Sub
            ' Setting txtResult raises its TextChanged, so finish runs twice here.
            Dim s As String = App.LayerService.BuildResultPath(fn)
            txtResult.Text = s
            finish()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the output text re-runs finish through TextChanged, which disables Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Reads every field and runs the operation for the current mode; Finish is enabled only after
    ''' finish() has passed.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim etr As New AlneRix.CYVOVOOutRun(True, EtStrings.OutProgCaption)

        Dim inputLayer As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        Dim deltaX As Double = 0
        Dim deltaY As Double = 0
        ' Text that is not numeric becomes 0; numeric text converts with the current culture, so
        ' "2,5" and "2.5" may parse differently.
        If IsNumeric(txtDX.Text) Then deltaX = CType(txtDX.Text, Double)
        If IsNumeric(txtDY.Text) Then deltaY = CType(txtDY.Text, Double)
        ' Both the reference layer and the coordinates are passed; either may be empty or zero
        ' when the other one was supplied.
        Dim refLayer As String = cmbRefLay.Text
        Dim refX As Double = 0
        Dim refY As Double = 0
        If IsNumeric(txtOrX.Text) Then refX = CType(txtOrX.Text, Double)
        If IsNumeric(txtOrY.Text) Then refY = CType(txtOrY.Text, Double)

        Dim sts As Integer
        If sF = EtStrings.TransStr Then
            ' Shift mode calls RotateShapes with deltaX as its only amount; deltaY is not passed.
            sts = etr.RotateShapes(inputLayer, outputLayer, deltaX, refLayer, refX, refY)
        ElseIf sF = EtStrings.ScaleStr Then
            sts = etr.ScaleShapes(inputLayer, outputLayer, deltaX, deltaY, refLayer, refX, refY)
        End If

        ' A status of 0 counts as success and stores the output path; any other status clears
        ' ResultPath.
        If sts = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = EtStrings.OkStr
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = EtStrings.ErrorStr
        End If

        ' The shared result dialog opens at the wizard's top-left corner with the wizard's owner
        ' as its owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        Dim n As DialogResult
        ' ShowDialog blocks until the result dialog closes; only then is the wizard closed and
        ' disposed.
        n = App.AppContext.MainForms.ResultDialog.ShowDialog()

        Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Fires both for typing and for list selection, so every change to the input re-validates.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        finish()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        finish()
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order (input name, input path, output, factors, reference); the
    ''' first failure shows its message key and disables Finish, and if every check passes the
    ''' message is cleared and Finish is enabled. Example: scale mode with DX "2" and DY "0" stops
    ''' at ZeroDeltaErrors.
    ''' </summary>
    Private Sub finish()
        Dim inputLayer As String
        Dim outputLayer As String

        inputLayer = cmbLay.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = EtStrings.NoInputLayerError
            cmdFinish.Enabled = False
        Else
            ' The input name must pass PathValidator with the ".tab" argument, not just be
            ' non-empty.
            If App.PathValidator.IsValidPath(inputLayer, EtStrings.TabFileExtension) = False Then
                labMessage.Text = EtStrings.NoInputLayerExistError
                cmdFinish.Enabled = False
            Else
                outputLayer = Trim(txtResult.Text)

                If outputLayer.Length = 0 Then
                    labMessage.Text = EtStrings.NoOutputLayerError
                    cmdFinish.Enabled = False
                Else
                    If sF = EtStrings.TransStr Then
                        ' Shift mode only requires DX to be non-empty; "0" or non-numeric text
                        ' passes here.
                        If Trim(txtDX.Text).Length = 0 Then
                            labMessage.Text = EtStrings.NoDeltaTransXError
                            cmdFinish.Enabled = False
                            Exit Sub
                        End If
                    Else
                        ' Scale mode needs both factors present.
                        If Trim(txtDX.Text).Length = 0 Or Trim(txtDY.Text).Length = 0 Then
                            labMessage.Text = EtStrings.NoDeltaScaleError
                            cmdFinish.Enabled = False
                            Exit Sub
                        Else
                            ' Text that is not numeric, or that converts to zero such as "0", "0.0"
                            ' or "00", counts as zero, while an empty field was
                            ' already caught above.
                            If Not IsNumeric(txtDX.Text) OrElse Not IsNumeric(txtDY.Text) OrElse CDbl(txtDX.Text) = 0 OrElse CDbl(txtDY.Text) = 0 Then
                                labMessage.Text = EtStrings.ZeroDeltaErrors
                                cmdFinish.Enabled = False
                                Exit Sub
                            End If
                        End If
                    End If


                    ' A reference is satisfied by both coordinates or by a reference layer.
                    ' Example: OrX "5", OrY empty and no layer gives NoOrientationError; naming a
                    ' layer lets it pass.
                    If Trim(txtOrX.Text).Length = 0 Or Trim(txtOrY.Text).Length = 0 Then
                        If Trim(cmbRefLay.Text).Length = 0 Then
                            labMessage.Text = EtStrings.NoOrientationError
                            cmdFinish.Enabled = False
                            Exit Sub
                        End If
                    End If

                    labMessage.Text = ""
                    cmdFinish.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub txtDX_TextChanged(sender As Object, e As EventArgs) Handles txtDX.TextChanged
        finish()
    End Sub

    ''' <summary>
    ''' One handler for all four numeric boxes; FilterKeyChar's result goes to Handled, so True
    ''' drops the keystroke.
    ''' </summary>
    Private Sub txtDY_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDY.KeyPress, txtDX.KeyPress, txtOrY.KeyPress, txtOrX.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, c, False)
    End Sub

    Private Sub txtDY_TextChanged(sender As Object, e As EventArgs) Handles txtDY.TextChanged
        finish()
    End Sub

    Private Sub txtOrX_TextChanged(sender As Object, e As EventArgs) Handles txtOrX.TextChanged
        finish()
    End Sub

    Private Sub txtOrY_TextChanged(sender As Object, e As EventArgs) Handles txtOrY.TextChanged
        finish()
    End Sub

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click, but filtered to point layers and filling cmbRefLay; it
    ''' shares the input folder setting.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Dim it As GeoFileItem
        Dim ln As String
        Dim k As Integer

        Try
            Dim fileBrowser As New ValbeLix
            Dim dir As String = App.AppGlobals.Settings.inputDialogPath
            fileBrowser.SetPath(dir)
            fileBrowser.Filter = AddressOf pFilterReference
            fileBrowser.ShowDialog()
            it = fileBrowser.GeoFileItem

            If it Is Nothing Then Exit Sub

            ln = it.FullFeatureName ' начальное значение

            If it.FileType = GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = it.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(it.FullFileName)
            End If

            k = cmbRefLay.Items.Add(ln)
            k = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = k

            finish()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function pFilterReference(fi As FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Point
    End Function

    ''' <summary>
    ''' Same pattern as FillLayer, with refTypes and cmbRefLay.
    ''' </summary>
    Private Sub FillRefLayer()
        Dim lays As New Collection
        Try
            lays = App.LayerService.LoadLayers(refTypes)

            If lays IsNot Nothing Then
                If lays.Count > 0 Then
                    For i As Integer = 1 To lays.Count
                        cmbRefLay.Items.Add(lays.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' The named texts RotateShapesWizard reads. TransStr and ScaleStr are the mode words the main
''' window's rows pass (rotate: "Transform", scale: "Scale"); TabFileExtension is the path check's
''' second argument, which the check ignores; every other member gives its own name as text, as
''' hidden strings give their keys.
''' </summary>
Friend Module EtStrings
    ''' <summary>
    ''' Mode words matched against sF; they also decide which help page loads.
    ''' </summary>
    Friend Const TransStr As String = "Transform"
    Friend Const ScaleStr As String = "Scale"
    ''' <summary>
    ''' Passed as the second argument to every PathValidator.IsValidPath call in the wizard.
    ''' </summary>
    Friend Const TabFileExtension As String = ".tab"
    Friend Const LayerInNotDefinedString As String = "LayerInNotDefinedString"
    Friend Const AttentionString As String = "AttentionString"
    Friend Const CannotDeleteFileString As String = "CannotDeleteFileString"
    Friend Const OutProgCaption As String = "OutProgCaption"
    Friend Const OkStr As String = "OkStr"
    Friend Const ErrorStr As String = "ErrorStr"
    Friend Const NoInputLayerError As String = "NoInputLayerError"
    Friend Const NoInputLayerExistError As String = "NoInputLayerExistError"
    Friend Const NoOutputLayerError As String = "NoOutputLayerError"
    Friend Const NoDeltaTransXError As String = "NoDeltaTransXError"
    Friend Const NoDeltaScaleError As String = "NoDeltaScaleError"
    Friend Const ZeroDeltaErrors As String = "ZeroDeltaErrors"
    Friend Const NoOrientationError As String = "NoOrientationError"
End Module
