' Lets the user choose a point layer, an output target and a positive tolerance, then connects the
' layer's natural neighbours into that target. The input comes from layers loaded at startup or
' from a browse dialog limited to point items. The output comes from a save dialog limited to
' GeoPackage or MapInfo files. CheckFieldsNTol runs after every edit to the layer combo, the
' result box or the tolerance box, and after each browse, and only it enables Finish. Both dialogs
' start from paths remembered in AppGlobals.Settings, and Finish runs the operation, shows
' ResultDialog at the wizard's position, then closes and disposes the form.
Imports System.IO

Imports App
Imports GeoCore

''' <summary>
''' Wizard that links natural neighbour points of one input layer into a GeoPackage or MapInfo output.
''' Finish stays disabled until CheckFieldsNTol accepts every field.
''' </summary>
Public Class ConnectNaturalNeighborsWizard


    ''' <summary>
    ''' Built once from the workspace directory and a looked-up suffix, and used only to build the
    ''' help page address in the constructor.
    ''' </summary>
    Private cnnHTMLPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    ''' <summary>
    ''' Geometry types passed to LoadLayers when filling the combo; the constructor adds only Point.
    ''' </summary>
    Private srcLayTypes As List(Of GeoType)

    Public Sub New()
        ' Initialize the designer's components.
        InitializeComponent()

        ' The address is a looked-up prefix, then cnnHTMLPath, then a looked-up suffix.
        Dim navTo As String = StringTable.Lookup(26263) & cnnHTMLPath & StringTable.Lookup(45926)
        helpBrowser.Navigate(navTo)

        ' initialize global data
        srcLayTypes = New List(Of GeoType)
        srcLayTypes.Add(GeoType.Point)
        labMessage.Text = ""
        ' The combo is filled only after srcLayTypes exists, because LoadLayers receives that
        ' list.
        PopulateCurrLays()
    End Sub

    '=====================================================================
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileItem As GeoFileItem
            Dim etDialog As New Tools.ValbeLix()
            Dim currInputsStr As String = AppGlobals.Settings.inputDialogPath
            ' Opens at the last remembered input location, and GeoTypeFilter keeps the listing to
            ' point items.
            etDialog.SetPath(currInputsStr)
            etDialog.Filter = AddressOf GeoTypeFilter
            etDialog.ShowDialog()

            fileItem = etDialog.GeoFileItem
            ' A cancelled dialog yields Nothing, which leaves the combo and the remembered path
            ' unchanged.
            If fileItem Is Nothing Then Exit Sub

            Dim lname As String = fileItem.FullFeatureName

            'Set navigation values
            If fileItem.FileType = GeoFileType.GeoPackage Then
                ' For a GeoPackage the file itself is remembered rather than its folder, so the
                ' next browse reopens the same package.
                AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)
            End If

            'Add to combo box
            cmbLay.Items.Add(lname)
            ' Each browse appends a new entry, even when that name is already listed, and then
            ' selects it.
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index

            ' Called directly because selecting an entry whose text equals the current text would
            ' not raise TextChanged.
            CheckFieldsNTol()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Falls through to the Boolean default of False, so only point items are listed.
    ''' </summary>
    Private Function GeoTypeFilter(item As Tools.FileItem) As Boolean
        If item.GeoItem.GeoType = GeoType.Point Then
            Return True
        End If
    End Function

    Private Function GPKGandMFilter(ft As Tools.FileItem) As Boolean
        ' Any other file type falls through to the Boolean default of False.
        If ft.GeoItem.FileType = GeoFileType.GeoPackage Or ft.GeoItem.FileType = GeoFileType.MapInfo Then
            Return True
        End If
    End Function

    '=====================================================================
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try

            ' An output is only chosen after an input layer name is present.
            If cmbLay.Text = String.Empty Then
                Dim msgb As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            '===================================
            Dim outputstr As String
            Dim CanEdit As Boolean
            Dim aFile As Boolean
            Dim resFile As GeoFileItem

            Dim etDialog As New Tools.ValbeLix()

            Dim currOutputs As String = AppGlobals.Settings.outputDialogPath

            etDialog.SetPath(currOutputs)
            etDialog.Filter = AddressOf GPKGandMFilter
            ' Save returns Nothing on cancel, which leads to the empty result below.
            resFile = etDialog.Save()

            If resFile IsNot Nothing Then

                If resFile.FileType = GeoFileType.GeoPackage Then
                    ' A GeoPackage target is the file path, then a looked-up separator, then the
                    ' layer name, so one file can hold the named output layer.
                    outputstr = resFile.FullFileName & StringTable.Lookup(5310) & resFile.LayerName 'Formats file path to puts in text file
                    AppGlobals.Settings.outputDialogPath = resFile.FullFileName
                Else
                    outputstr = resFile.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(resFile.FullFileName)
                End If

                ' The whole combined string is validated, not only the file path.
                CanEdit = PathValidator.IsValidPath(outputstr, StringTable.Lookup(1586))

                If CanEdit = True Then
                    '==== Create Layer and Record
                    aFile = LayerService.IsLayerFileValid(outputstr)


                    If aFile = False Then
                        MsgBox(StringTable.Lookup(45431) & outputstr)
                        ' Clearing the string makes BuildResultPath receive empty input, as
                        ' happens on cancel.
                        outputstr = String.Empty
                    End If
                End If
            Else
                outputstr = String.Empty
            End If

            ' Every branch reaches this line with outputstr set, possibly empty; writing txtResult
            ' also raises TextChanged, which re-runs the check.
            Dim resVal As String = LayerService.BuildResultPath(outputstr)
            txtResult.Text = resVal

            CheckFieldsNTol()

        Catch ex As Exception
            Dim msgb As MsgBoxResult = MsgBox(ex.Message)
            ' With the output box emptied, the check leaves Finish disabled.
            txtResult.Text = String.Empty

        End Try
    End Sub
    '=====================================================================
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inputF As String = cmbLay.Text
        Dim destF As String = txtResult.Text

        Dim msg As String = ""
        ' The layer is checked again here; on failure the message is shown in ResultDialog and the
        ' wizard closes without running.
        If InputValidator.CheckLayerSelection(inputF, msg, "") = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        '==== Snap distance is in the units of the  layer.
        Dim snapDist As Double = Convert.ToDouble(txtTolerance.Text)

        ' Only a return of 0 counts as success; any other value takes the failure branch.
        Dim runR As Integer = outRun.ConnectNaturalNeighbors(inputF, destF, snapDist)

        If runR = 0 Then
            '==== set the muo memory layer from the output layer
            ResultStore.SaveResultPath(destF)

            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)

        Else
            '==== Generic block
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)

        End If
        '==== Notices and messages
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' The dialog takes the wizard's top-left corner and its owner, so it appears where the
        ' wizard stood.
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        ' Disposal follows Close, so this form instance cannot be shown again.
        Me.Dispose()
        Exit Sub

    End Sub
    '=====================================================================
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    '=====================================================================
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'This is just to initiate the text changed event after a drop down selection.

    End Sub
    '=====================================================================
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckFieldsNTol()

    End Sub
    '=====================================================================
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckFieldsNTol()

    End Sub
    '=====================================================================
    Private Sub CheckFieldsNTol()
        ' The checks run in a fixed order and stop at the first failure, so labMessage shows only
        ' the earliest unmet rule and Finish stays off.
        Dim layName As String = cmbLay.Text

        If Trim(layName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        '==== OK now we have a layer name
        Dim outfileName As String = txtResult.Text

        ' This is the same path test used for the output in cmdResult_Click.
        If PathValidator.IsValidPath(layName, StringTable.Lookup(1586)) = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' A blank output box, after a cancel or a failed output check, stops here before the units
        ' lookup.
        If Trim(outfileName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        '==== Check for empty out fields => lblUnits is the last edit field so set output Units now
        Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layName)

        '==== Check for tolerance
        Dim layToler As Double
        ' Text that is not numeric, such as "abc", and numeric values of zero or less, such as "0"
        ' or "-1", produce the same message and keep Finish disabled.
        If IsNumeric(Trim(Me.txtTolerance.Text)) = True Then
            layToler = Convert.ToDouble(Trim(Me.txtTolerance.Text))
            If layToler <= 0 Then

                labMessage.Text = StringTable.Lookup(45845)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else

            labMessage.Text = StringTable.Lookup(45845)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The message is cleared and Finish enabled only when every check above has passed.
        labMessage.Text = ""
        cmdFinish.Enabled = True
        Return

    End Sub

    Private Sub PopulateCurrLays()
        Dim curColLays As New Collection
        ' Any load error is shown in a message box, leaving the list empty so the user can still
        ' browse for a layer.
        Try
            ' LoadLayers returns a one-based Collection, which is why the loop runs from 1 to
            ' Count.
            curColLays = LayerService.LoadLayers(srcLayTypes)
            If curColLays IsNot Nothing Then
                If curColLays.Count > 0 Then
                    Dim iv1 As Integer
                    For iv1 = 1 To curColLays.Count
                        cmbLay.Items.Add(curColLays.Item(iv1))
                    Next iv1
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub TolExpRestrictDigitNDec(sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim txtBoxe As TextBox = DirectCast(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to True drops the key; FilterKeyChar decides which characters reach the
        ' box.
        e.Handled = NativeMethods.FilterKeyChar(txtBoxe, c, False)

    End Sub


    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ' Each edit of the tolerance re-runs the full check, so Finish follows the typed value
        ' immediately.
        CheckFieldsNTol()

    End Sub
End Class
