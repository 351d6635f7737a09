''' <summary>
''' A wizard form that gathers a polyline input layer, a reference layer, an output path and a
''' tolerance, then runs a snapping operation and reports the outcome in the shared result dialog.
''' The constructor fills both layer combos from App.LayerService using two geometry-type lists. The
''' browse buttons add a picked layer to a combo and select it. Every handler that changes an input
''' calls DoEnabling, which checks the inputs in a fixed order, enables Finish only when all checks
''' pass, and also refreshes the units label and the options frame. Finish reads the controls, runs
''' the operation, stores or clears the result path according to the return code, and then closes
''' the wizard.
''' </summary>
Public Class SnapPointsWizard
    ''' <summary>
    ''' The path is built when the field is initialised, so App.AppContext.Workspace.Info must
    ''' already be set up when the form is constructed.
    ''' </summary>
    Private helpUrl As String = App.AppContext.Workspace.Info.DirectoryPath + "\Help\SnapToLine-MA.html"

    ''' <summary>
    ''' These are the geometry types passed to LoadLayers: the source list limits the input combo to
    ''' polylines, and the target list lets the reference combo offer points, polygons, multipoints
    ''' and polylines.
    ''' </summary>
    Dim listGeoTypeSource As List(Of GeoCore.GeoType)
    Dim listGeoTypeTarget As List(Of GeoCore.GeoType)
    Sub New()

        ' Этот вызов является обязательным.
        InitializeComponent()


        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim startPageUrl As String = "file://" + helpUrl + App.StringTable.Lookup(98565)
        helpBrowser.Navigate(startPageUrl)

        ' Both lists must be filled before InitInLayersCombo and InitRefLayersCombo run below,
        ' because those methods pass them to LoadLayers.
        listGeoTypeSource = New List(Of GeoCore.GeoType)()
        listGeoTypeSource.Add(GeoCore.GeoType.Polyline)

        listGeoTypeTarget = New List(Of GeoCore.GeoType)()
        listGeoTypeTarget.Add(GeoCore.GeoType.Point)
        listGeoTypeTarget.Add(GeoCore.GeoType.Polygon)
        listGeoTypeTarget.Add(GeoCore.GeoType.MultiPoint)
        listGeoTypeTarget.Add(GeoCore.GeoType.Polyline)

        ' After this line, only DoEnabling sets the message again.
        labMessage.Text = ""

        InitInLayersCombo()
        InitRefLayersCombo()
    End Sub

    Private Sub InitInLayersCombo()
        Dim InLayerList As Collection = New Collection
        ' Any exception while loading layers is shown in a message box, and the combo keeps only
        ' the items added before the failure.
        Try
            ' A result of Nothing or an empty collection leaves the combo unchanged.
            InLayerList = App.LayerService.LoadLayers(listGeoTypeSource)
            If (InLayerList IsNot Nothing) Then
                If InLayerList.Count > 0 Then
                    Dim n As Integer = InLayerList.Count
                    ' VB Collection indices start at 1, so the loop runs from 1 to Count
                    ' inclusive.
                    For i As Integer = 1 To n
                        Me.cmbLay.Items.Add(InLayerList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This mirrors InitInLayersCombo, but it uses the target geometry list and fills cmbRefLay.
    ''' </summary>
    Private Sub InitRefLayersCombo()
        Dim InLayerList As Collection = New Collection
        Try
            InLayerList = App.LayerService.LoadLayers(listGeoTypeTarget)
            If (InLayerList IsNot Nothing) Then
                If InLayerList.Count > 0 Then
                    Dim n As Integer = InLayerList.Count
                    For i As Integer = 1 To n
                        cmbRefLay.Items.Add(InLayerList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ' Выбор входного слоя
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click

        Try
            ' The dialog opens at the last input location stored in the shared settings, which the
            ' reference-layer browse also reads and writes.
            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogPath)

            dlg.Filter = AddressOf FilterLine
            dlg.ShowDialog()
            Dim f As GeoCore.GeoFileItem = dlg.GeoFileItem
            ' A null GeoFileItem is treated as a cancelled dialog, and the combo is left
            ' untouched.
            If f Is Nothing Then
                Return
            End If

            Dim fullFeatureName As String = f.FullFeatureName
            ' For a FileGDB the remembered path is FullFileName itself, and for other types it is
            ' the directory that contains FullFileName.
            If f.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = f.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(f.FullFileName)
            End If

            ' The name is appended even if it is already listed, so picking the same layer twice
            ' gives duplicate entries; selecting the new last item changes the combo text, and
            ' DoEnabling is then called explicitly as well.
            cmbLay.Items.Add(fullFeatureName)
            Dim ci As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ci
            DoEnabling()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This is the browse-dialog filter for the input layer, and it accepts only polyline items.
    ''' </summary>
    Private Function FilterLine(ByVal item As GeoCore.Tools.FileItem) As Boolean
        If item.GeoItem.GeoType = GeoCore.GeoType.Polyline Then Return True Else Return False
    End Function

    ''' <summary>
    ''' This is the save-dialog filter for the output, and it accepts items by file type rather than
    ''' by geometry.
    ''' </summary>
    Private Function FilterGeoTableOrVector(ByVal item As GeoCore.Tools.FileItem) As Boolean
        If item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Then Return True Else Return False
    End Function

    ' Выбор выходного слоя
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click

        Try
            ' An output cannot be chosen until an input layer is entered, so the user gets a
            ' message and nothing changes.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If

            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dialogPath)

            dlg.Filter = AddressOf FilterGeoTableOrVector
            ' A null result leads to an empty fullFeatureName, which is still passed to
            ' BuildResultPath.
            Dim f As GeoCore.GeoFileItem = dlg.Save()
            Dim fullFeatureName As String
            If f IsNot Nothing Then

                ' A FileGDB output is named by its feature name, and any other output is named by
                ' its file name; the remembered save folder follows the same split as the input
                ' browse.
                If f.FileType = GeoCore.GeoFileType.FileGDB Then
                    fullFeatureName = f.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = f.FullFileName
                Else
                    fullFeatureName = f.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(f.FullFileName)
                End If
                ' The layer-file check runs only for a name that validates as a vector path; if
                ' that check fails, the user is told and the name is blanked before the result
                ' path is built.
                Dim area = App.PathValidator.IsValidPath(fullFeatureName, "et_vector")

                If area Then
                    Dim be As Boolean = App.LayerService.IsLayerFileValid(fullFeatureName)
                    If Not be Then
                        MsgBox(App.StringTable.Lookup(45431) & fullFeatureName)
                        fullFeatureName = String.Empty
                    End If
                End If
            Else
                fullFeatureName = String.Empty
            End If

            Dim textResult As String = App.LayerService.BuildResultPath(fullFeatureName)
            txtResult.Text = textResult


            DoEnabling()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the box raises txtResult_TextChanged, so DoEnabling runs again and disables
            ' Finish.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim runner As New AlneRix.CYVOVOOutRun(True, "Snapping...")

        Dim lineLayer As String = Me.cmbLay.Text
        Dim pointLayer As String = Me.cmbRefLay.Text
        Dim outputPointsLayer = Me.txtResult.Text
        Dim lastError As String = ""

        ' On failure, lastError becomes the dialog text, and the wizard then closes and disposes
        ' itself instead of returning to the inputs.
        Dim re = App.InputValidator.CheckLayerSelection(lineLayer, lastError, pointLayer)
        If re = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = lastError
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim tolerance As Double
        Dim retVal As Integer

        ' This conversion relies on DoEnabling, which enables Finish only after the trimmed text
        ' passes IsNumeric and is greater than zero.
        tolerance = Convert.ToDouble((Me.txtTolerance.Text))
        Dim keepSrcSref As Boolean = Me.chkKeepSourceSref.Checked

        Dim opVx As String
        If (Me.VertexOption.Checked) Then
            opVx = "v1"
        Else
            opVx = "ve"
        End If
        Dim snapZ As Boolean = Me.chkSnapZ.Checked

        ' A return value of 0 is treated as success and the output path is saved; any other value
        ' clears the stored result path.
        retVal = runner.SnapPoints(lineLayer, pointLayer, outputPointsLayer, tolerance, opVx, snapZ, keepSrcSref)
        If retVal = 0 Then
            App.ResultStore.SaveResultPath(outputPointsLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The dialog is placed at the wizard's top-left corner, owned by the wizard's owner and
        ' shown modally, and the wizard is closed and disposed only after it returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        DoEnabling()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        DoEnabling()
    End Sub

    ''' <summary>
    ''' The checks run in this order: input present, input a valid vector path, output present,
    ''' reference present, reference a valid vector path, tolerance numeric and positive. Each
    ''' failure sets its own message, disables Finish and returns, so only the first problem found
    ''' is reported; the output text is checked only for being non-empty.
    ''' </summary>
    Private Sub DoEnabling()
        Dim inputFileName As String = Me.cmbLay.Text
        Dim s As String = Trim(inputFileName)
        If s.Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim vector = App.PathValidator.IsValidPath(inputFileName, "et_vector")
        If Not vector Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outputFileName As String = Me.txtResult.Text
        s = Trim(outputFileName)
        If s.Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim refLayerFileName As String = Me.cmbRefLay.Text
        s = Trim(Me.cmbRefLay.Text)
        If s.Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(51033)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        vector = App.PathValidator.IsValidPath(refLayerFileName, "et_vector")
        If Not vector Then
            Me.labMessage.Text = App.StringTable.Lookup(51092)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label shows the linear units of whichever layer's spatial reference is kept:
        ' the input layer when the box is checked, otherwise the reference layer.
        If chkKeepSourceSref.Checked Then
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputFileName)
        Else
            Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(refLayerFileName)
        End If

        ' For example, "0.5" passes; "0", "-2" and "abc" all give message 80744 and disable
        ' Finish.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim d As Double = Convert.ToDouble(Trim(Me.txtTolerance.Text))
            If (d <= 0) Then
                Me.labMessage.Text = App.StringTable.Lookup(80744)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            Me.labMessage.Text = App.StringTable.Lookup(80744)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim refUnit As String = App.LayerService.GetLayerSrefLinearUnits(refLayerFileName)
        ' The options frame is hidden when the reference layer's units equal either of the two
        ' string-table entries, and shown for any other unit text.
        If refUnit = App.StringTable.Lookup(10046) Or refUnit = App.StringTable.Lookup(10025) Then
            Me.fraOptions.Visible = False
        Else
            Me.fraOptions.Visible = True
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefLayer.Click
        Try

            ' The reference browse starts from, and updates, the same inputDialogPath as the input
            ' browse.
            Dim dlg As New GeoCore.Tools.ValbeLix()
            Dim dialogPath As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dialogPath)

            dlg.Filter = AddressOf FilterPointsLineOrPoly
            dlg.ShowDialog()
            Dim f As GeoCore.GeoFileItem = dlg.GeoFileItem
            If f Is Nothing Then
                Return
            End If

            Dim fullFeatureName As String = f.FullFeatureName
            If f.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = f.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(f.FullFileName)
            End If

            cmbRefLay.Items.Add(fullFeatureName)
            Dim ci As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = ci
            DoEnabling()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' This accepts the same four geometry types as listGeoTypeTarget, so layers picked by browsing
    ''' match those loaded into the reference combo.
    ''' </summary>
    Private Function FilterPointsLineOrPoly(ByVal item As GeoCore.Tools.FileItem) As Boolean
        If item.GeoItem.GeoType = GeoCore.GeoType.Point Or item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or item.GeoItem.GeoType = GeoCore.GeoType.Multipoint Then Return True Else Return False
    End Function

    Private Sub cmbRef_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRef_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        DoEnabling()
    End Sub

    ''' <summary>
    ''' FilterKeyChar decides per keystroke whether to block it, and a True result sets e.Handled so
    ''' the character never reaches the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = DirectCast(sender, TextBox)
        Dim _char As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(txtBox, _char, False)
    End Sub


    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        DoEnabling()
    End Sub
    ''' <summary>
    ''' Only the units label is refreshed here, using the same rule as DoEnabling. Finish and the
    ''' message are not re-evaluated, and any exception is silently ignored.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(cmbLay.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then
                Return
            End If

            Dim inputFileName As String = cmbLay.Text
            Dim refLayerFileName As String = cmbRefLay.Text

            Dim vector = App.PathValidator.IsValidPath(inputFileName, "et_vector")
            If Not vector Then
                Exit Sub
            End If

            vector = App.PathValidator.IsValidPath(refLayerFileName, "et_vector")
            If Not vector Then
                Exit Sub
            End If

            If chkKeepSourceSref.Checked Then
                Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inputFileName)
            Else
                Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(refLayerFileName)
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
