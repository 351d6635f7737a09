' A wizard dialog that gathers an input polygon layer, an output path, a smoothing method with its
' parameters, and optional densify and generalize distances. It then runs one of the CYVOVOOutRun
' smoothing calls and reports the outcome in the shared ResultDialog. The constructor fills the
' parameter combos and preloads matching layers. The browse buttons set the input or output path
' and remember the last folder in AppGlobals.Settings. Every change to the layer, output,
' checkboxes or distance text goes through DoOnControlsChanged, the only code here that enables
' cmdFinish. cmdFinish_Click then reads the controls, picks the method from the radio buttons and
' closes the form.
Imports GeoCore
Imports System.IO
Imports AlneRix
Imports GeoCore.Tools
Imports App
Public Class SmoothPolygonsWizard
    ''' <summary>
    ''' The help page path is built once, when the form is created, from the workspace directory.
    ''' </summary>
    Dim g_HelpFileName As String = App.AppContext.Workspace.Info.DirectoryPath & "\help_smoothpolygons.html"
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to choose which layers prefill cmbLay; the
    ''' constructor adds only Polygon.
    ''' </summary>
    Dim flClosedProgramAvailable As List(Of GeoType)

    Public Sub New()
        'Вызов процедуры, необходимой для конструктора Windows Forms.
        InitializeComponent()
        'Получим обобщенную форму имени текстового файла справки.
        Dim strHtmlHelpFileName As String = "file:///" & g_HelpFileName
        'Запишем в компонент вызова справки обобщенное имя файла.
        helpBrowser.Navigate(strHtmlHelpFileName)
        flClosedProgramAvailable = New List(Of GeoType)
        flClosedProgramAvailable.Add(GeoType.Polygon)
        labMessage.Text = ""
        cmbPar1.Items.Clear()
        ' Par1 offers 2 to 20 with a default of 5. Par2 offers 3 to 10 with a default of 3, the
        ' same list opB_Click builds for the B-spline option.
        For I As Integer = 2 To 20
            cmbPar1.Items.Add(CStr(I))
        Next
        cmbPar1.Text = 5
        For I As Integer = 3 To 10
            cmbPar2.Items.Add(CStr(I))
        Next
        cmbPar2.Text = 3
        ' This runs after the list above is filled, so LoadLayers already receives Polygon.
        FillDlgControlsByDataList()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileName As String
            Dim dlg = New ValbeLix
            Dim sPath As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(sPath)
            dlg.Filter = AddressOf LayerFileFilter
            Dim result As DialogResult = dlg.ShowDialog()
            Dim fi = dlg.GeoFileItem
            ' The dialog returns no item when it is cancelled, so the layer list and the saved
            ' path stay unchanged.
            If fi Is Nothing Then
                Exit Sub
            End If
            fileName = fi.FullFeatureName
            ' For a shapefile the remembered input path is the file itself; for other types it is
            ' the containing folder.
            If fi.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = fi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
            End If
            ' The name is appended even if it is already listed, and the new last entry becomes
            ' the selection.
            Dim j = Me.cmbLay.Items.Add(fileName)
            Dim i As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = i
            DoOnControlsChanged()
        Catch ex As Exception
            Dim result = MsgBox(ex.Message)
        End Try
    End Sub
    Private Function LayerFileFilter(item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Polygon
    End Function
    ''' <summary>
    ''' The save dialog offers only shapefile or file geodatabase targets.
    ''' </summary>
    Private Function OutputFileFilter(item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.Shapefile Or item.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            If Me.cmbLay.Text = String.Empty Then
                MsgBox("Input layer is not specified", vbOKOnly, Title:="Attention")
                Exit Sub
            End If
            Dim dlg = New ValbeLix
            Dim initpath = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(initpath)
            dlg.Filter = AddressOf OutputFileFilter
            Dim fi = dlg.Save()
            Dim fileName As String
            Dim checksResult As Boolean
            If fi IsNot Nothing Then
                ' Geodatabase output is passed as "file\layer". Other types use the file name alone.
                If fi.FileType = GeoFileType.FileGDB Then
                    fileName = fi.FullFileName & AppGlobals.LayerSign & fi.LayerName
                    AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    fileName = fi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
                End If
                ' The writability check runs only when the path passes IsValidPath. A failed check
                ' blanks the name, so Finish stays disabled by the empty-output rule in
                ' DoOnControlsChanged.
                checksResult = PathValidator.IsValidPath(fileName, ".shp")
                If checksResult Then
                    Dim result As Boolean = LayerService.IsLayerFileValid(fileName)
                    If Not result Then
                        MsgBox("You can not write to file " & fileName)
                        fileName = String.Empty
                    End If
                End If
            Else
                ' When the dialog is cancelled, an empty name is passed to BuildResultPath and
                ' whatever it returns replaces the output text.
                fileName = String.Empty
            End If
            Dim strName As String = LayerService.BuildResultPath(fileName)
            Me.txtResult.Text = strName
            Me.DoOnControlsChanged()
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim lret As Integer
        Dim outRun As New CYVOVOOutRun(True, "")
        Dim inputLayer As String = Me.cmbLay.Text
        Dim outputLayer As String = Me.txtResult.Text
        Dim strError = ""
        Dim blChecks As Boolean
        ' If the layer selection fails, the error is shown in ResultDialog at the wizard's
        ' position, and the wizard then closes and disposes itself without running.
        blChecks = InputValidator.CheckLayerSelection(inputLayer, strError, "")
        If Not blChecks Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = strError
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim drr = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        Dim sSplineType As String
        If opBezier.Checked Then
            sSplineType = "BEZ"
        ElseIf opB.Checked Then
            sSplineType = "B"
        ElseIf opT.Checked Then
            sSplineType = "T"
        Else
            sSplineType = "ANY"
        End If
        ' iDegU and iDegV take whatever cmbPar1 and cmbPar2 show. The Bezier call uses only iDegU.
        ' For the T-spline option, cmbPar2 holds the value labelled "Controls" rather than a
        ' degree.
        Dim iDegU As Int16 = Convert.ToInt16(cmbPar1.Text)
        Dim iDegV As Int16 = Convert.ToInt16(cmbPar2.Text)
        Dim dDensify As Double
        ' The distance is 0 whenever the box is unchecked or empty. For example, with the box
        ' checked and "2.5" typed, 2.5 is passed; with it unchecked, 0 is passed whatever the text
        ' says. DoOnControlsChanged rejects values of 0 or less while the box is checked.
        If chkDensify.Checked Then
            If txtDensify.Text = String.Empty Then
                dDensify = 0
            Else
                dDensify = Convert.ToDouble(txtDensify.Text)
            End If
        Else
            dDensify = 0
        End If
        Dim dGeneralize As Double
        If chkGeneralize.Checked Then
            If txtGeneralize.Text = String.Empty Then
                dGeneralize = 0
            Else
                dGeneralize = Convert.ToDouble(txtGeneralize.Text)
            End If
        Else
            dGeneralize = 0
        End If
        ' If none of the three options is checked, the Bezier call runs as well.
        If opBezier.Checked Then
            lret = outRun.SmoothPolygonsBezier(inputLayer, outputLayer, iDegU, dDensify, dGeneralize)
        ElseIf opB.Checked Then
            lret = outRun.SmoothPolygonsBSpline(inputLayer, outputLayer, iDegU, iDegV, dDensify, dGeneralize)
        ElseIf opT.Checked Then
            lret = outRun.SmoothPolygonsTSpline(inputLayer, outputLayer, iDegU, iDegV, dDensify, dGeneralize)
        Else
            lret = outRun.SmoothPolygonsBezier(inputLayer, outputLayer, iDegU, dDensify, dGeneralize)
        End If

        ' A return of 0 stores the output path in ResultStore; any other value clears
        ' ResultStore.ResultPath.
        If lret = 0 Then
            ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Successfully completed"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Program runtime error"
        End If
        ' ResultDialog is placed over the wizard and given the wizard's owner, so it stays
        ' attached to that owner after the wizard closes.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        DoOnControlsChanged()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        DoOnControlsChanged()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order: input present, input path valid, output present, densify
    ''' distance, generalize distance. The first failure shows its message, disables Finish and
    ''' stops. For example, a valid input and output with densify checked and "0" typed shows
    ''' "Densification parameter is not valid". The units labels are refreshed from the input layer
    ''' once its path passes.
    ''' </summary>
    Private Sub DoOnControlsChanged()
        Dim inputLayer As String = Me.cmbLay.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = "Specify input layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(inputLayer, ".shp") Then
            labMessage.Text = "File layer is not valid"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inputLayer)
        lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(inputLayer)
        Dim outputLayer As String = Me.txtResult.Text
        If Trim(outputLayer).Length = 0 Then
            labMessage.Text = "Specify output file name"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim dVal As Double
        If chkDensify.Checked Then
            ' Text must be numeric after trimming and greater than zero. Text such as "abc" and
            ' "-1" both disable Finish.
            If IsNumeric(Trim(txtDensify.Text)) Then
                dVal = Convert.ToDouble(Trim(txtDensify.Text))
                If dVal <= 0 Then
                    labMessage.Text = "Densification parameter is not valid"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Densification parameter is not valid"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        If chkGeneralize.Checked Then
            If IsNumeric(Trim(txtGeneralize.Text)) Then
                dVal = Convert.ToDouble(Trim(txtGeneralize.Text))
                If dVal <= 0 Then
                    labMessage.Text = "Generalization parameter is not valid"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Generalization parameter is not valid"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Only when every check passes is the message cleared and Finish enabled.
        labMessage.Text = ""

        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' The Collection returned by LoadLayers is 1-based, so the loop runs from 1 to Count. A
    ''' Nothing or empty result leaves cmbLay as it is.
    ''' </summary>
    Private Sub FillDlgControlsByDataList()
        Dim DataList As New Collection
        Try
            Dim DataCount As Integer
            DataList = LayerService.LoadLayers(flClosedProgramAvailable)
            If DataList IsNot Nothing Then

                If DataList.Count > 0 Then
                    DataCount = DataList.Count
                    For I As Integer = 1 To DataCount
                        Me.cmbLay.Items.Add(DataList(I))
                    Next
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each key typed into either distance box goes to NativeMethods.FilterKeyChar; when it returns
    ''' True, Handled suppresses that character.
    ''' </summary>
    Private Sub KeyPress_Digital_Point(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDensify.KeyPress, txtGeneralize.KeyPress
        Dim tB As TextBox

        tB = CType(sender, TextBox)

        Dim k As Char

        k = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tB, k, False)

    End Sub
    ''' <summary>
    ''' Both distance boxes revalidate on every edit, so Finish follows the text as it is typed.
    ''' </summary>
    Private Sub txtDensify_TextChanged(sender As Object, e As EventArgs) Handles txtDensify.TextChanged, txtGeneralize.TextChanged
        DoOnControlsChanged()
    End Sub
    ''' <summary>
    ''' Checking the box decides whether the densify text is validated, so visibility changes first
    ''' and DoOnControlsChanged then re-runs.
    ''' </summary>
    Private Sub chkDensify_CheckedChanged(sender As Object, e As EventArgs) Handles chkDensify.CheckedChanged
        If chkDensify.Checked = True Then
            txtDensify.Visible = True
            lblUnits.Visible = True
        Else
            txtDensify.Visible = False
            lblUnits.Visible = False
        End If
        DoOnControlsChanged()
    End Sub
    ''' <summary>
    ''' This mirrors the densify toggle: the generalize text and its units label are shown only
    ''' while the box is checked.
    ''' </summary>
    Private Sub chkGeneralize_CheckedChanged(sender As Object, e As EventArgs) Handles chkGeneralize.CheckedChanged
        If chkGeneralize.Checked = True Then
            txtGeneralize.Visible = True
            lblUnits1.Visible = True
        Else
            txtGeneralize.Visible = False
            lblUnits1.Visible = False
        End If
        DoOnControlsChanged()
    End Sub
    ''' <summary>
    ''' The three option buttons share this handler, which redefines cmbPar2. It is hidden for
    ''' Bezier. For B-spline it gets a degree list from 3 to 10 with a default of 3. For T-spline it
    ''' gets a "Controls" list from 1 to 100 with a default of 10. The items are rebuilt on every
    ''' click, so any earlier Par2 choice is reset.
    ''' </summary>
    Private Sub opB_Click(sender As Object, e As EventArgs) Handles opB.Click, opT.Click, opBezier.Click
        If opBezier.Checked Then
            cmbPar2.Visible = False
            labPar2.Visible = False
        ElseIf opB.Checked Then
            labPar2.Text = "Degree U"
            cmbPar2.Visible = True
            labPar2.Visible = True
            cmbPar2.Items.Clear()
            For I As Integer = 3 To 10
                Dim index As Integer = cmbPar2.Items.Add(CStr(I))
            Next
            cmbPar2.Text = 3
        ElseIf opT.Checked Then
            labPar2.Text = "Controls"
            cmbPar2.Visible = True
            labPar2.Visible = True
            cmbPar2.Items.Clear()
            For I As Integer = 1 To 100
                Dim index As Integer = cmbPar2.Items.Add(CStr(I))
            Next
            cmbPar2.Text = 10
        End If

    End Sub

End Class
