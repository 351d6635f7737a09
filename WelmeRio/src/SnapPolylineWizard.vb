' A Windows Forms wizard gathers a source polyline layer, a reference layer, an output name and a
' snapping tolerance, then runs a snapping operation and reports the outcome in a shared result
' dialog. The constructor loads a help page and fills both layer combos from the layer service.
' Each change to a layer combo, the result box or the tolerance reruns ButtonState, which
' validates the inputs in a fixed order and enables Finish only when all of them pass. The browse
' buttons add the chosen feature to a combo and store its folder in shared settings for the next
' dialog. Finish maps the option buttons to strings and passes them to SnapPolylines.
Imports System.ComponentModel
Imports GeoCore

Public Class SnapPolylineWizard
    ''' <summary>
    ''' Built when the form is constructed by plain concatenation with no separator added, so
    ''' DirectoryPath must already end with a path separator for the help file to resolve.
    ''' </summary>
    Dim pathHelp As String = App.AppContext.Workspace.Info.DirectoryPath & "GeneralTools\snap2polyline.html"
    ''' <summary>
    ''' Geometry types passed to LoadLayers to fill the source combo cmbLay.
    ''' </summary>
    Private layPolyList As List(Of GeoType)
    ''' <summary>
    ''' Geometry types passed to LoadLayers to fill the reference combo cmbRefLay; unlike the source
    ''' list it includes Polygon.
    ''' </summary>
    Private layRefList As List(Of GeoType)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim nav As String = "file://" & pathHelp
        helpBrowser.Navigate(nav)
        layPolyList = New List(Of GeoType)
        layPolyList.Add(GeoType.Polyline) 'layers for snaping polylines
        layRefList = New List(Of GeoType)
        layRefList.Add(GeoType.Polyline)
        layRefList.Add(GeoType.Polyline)
        layRefList.Add(GeoType.Polyline)
        layRefList.Add(GeoType.Polygon)
        ' Clears the status label; it is filled later by ButtonState.
        labMessage.Text = ""
        FillListBoxes()
        FillRefListBoxes()
    End Sub
#Region "Interface routines"
    ''' <summary>
    ''' Appends the names of the open layers matching layPolyList to cmbLay. Existing items are not
    ''' cleared, so a second call adds duplicates.
    ''' </summary>
    Private Sub FillListBoxes()
        Dim layNames As New Collection
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to
            ' Count. Any error is shown in a message box and leaves the list empty or partly
            ' filled.
            layNames = App.LayerService.LoadLayers(layPolyList)
            If Not layNames Is Nothing AndAlso layNames.Count > 0 Then
                Dim cnt As Integer = layNames.Count
                For i As Integer = 1 To cnt
                    cmbLay.Items.Add(layNames(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub FillRefListBoxes()
        Dim layNames As New Collection
        Try
            ' Uses layRefList, so the reference combo offers both polyline and polygon layers.
            layNames = App.LayerService.LoadLayers(layRefList)
            If Not layNames Is Nothing AndAlso layNames.Count > 0 Then
                Dim cnt As Integer = layNames.Count
                For i As Integer = 1 To cnt
                    Dim idx = cmbRefLay.Items.Add(layNames(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
#Region "Interface Control"
    ''' <summary>
    ''' Opens the ValbeLix browse dialog limited to polyline items, then adds the chosen feature
    ''' name to cmbLay and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim etDialog As GeoCore.Tools.ValbeLix
            Dim fName As String
            Dim fitem As GeoCore.GeoFileItem
            etDialog = New GeoCore.Tools.ValbeLix
            Dim inputPath As String = App.AppGlobals.Settings.inputDialogPath
            etDialog.SetPath(inputPath)
            ' The filter delegate decides which items the dialog lists.
            etDialog.Filter = AddressOf FilterPolyline
            etDialog.ShowDialog()
            fitem = etDialog.GeoFileItem
            ' When the dialog yields no item, nothing changes, including the stored start path.
            If fitem Is Nothing Then
                Exit Sub
            End If
            fName = fitem.FullFeatureName
            ' For a file geodatabase, the full file name itself becomes the next start path. For
            ' other types, its containing directory is stored instead.
            If fitem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fitem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fitem.FullFileName)
            End If
            ' The name is added even if it is already in the list. Selecting it changes the combo
            ' text, which can also reach ButtonState through cmbLay_TextChanged.
            cmbLay.Items.Add(fName)
            Dim idx1 As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idx1  'set index to just added item
            ButtonState()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts only polyline items for the source layer.
    ''' </summary>
    Private Function FilterPolyline(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline
    End Function
    ''' <summary>
    ''' Accepts file geodatabase and shapefile items of any geometry type; used by the save dialog
    ''' for the output.
    ''' </summary>
    Private Function FileFilter(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoFileType.FileGDB Or
                item.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    ''' <summary>
    ''' Asks for an output location with ValbeLix.Save, checks it, and writes the path built by
    ''' BuildResultPath into txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' A source layer must be chosen before the output can be set.
            If cmbLay.Text = String.Empty Then
                MsgBox("First select layer for generalize", , "Information")
                Exit Sub
            End If
            Dim fName As String
            Dim isExists As Boolean
            Dim fileExists As Boolean
            Dim fitem As GeoCore.GeoFileItem
            Dim etDialog As New GeoCore.Tools.ValbeLix
            Dim resultPath As String = App.AppGlobals.Settings.outputDialogPath
            etDialog.SetPath(resultPath)
            etDialog.Filter = AddressOf FileFilter
            fitem = etDialog.Save()
            If Not fitem Is Nothing Then
                If fitem.FileType = GeoFileType.FileGDB Then
                    fName = fitem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = fitem.FullFileName
                Else
                    fName = fitem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fitem.FullFileName)
                End If
                ' A name accepted by IsValidPath must also pass IsLayerFileValid. Otherwise the
                ' user is warned and the name is blanked before the result path is built.
                fileExists = App.PathValidator.IsValidPath(fName)
                If fileExists Then
                    isExists = App.LayerService.IsLayerFileValid(fName)
                    If Not isExists Then
                        Dim res = MsgBox("File have to exist: " & fName)
                        fName = String.Empty
                    End If
                End If
            Else
                fName = String.Empty
            End If

            Dim tabName As String = App.LayerService.BuildResultPath(fName)
            txtResult.Text = tabName
            ButtonState()
        Catch ex As Exception
            Dim res = MsgBox(ex.Message)
            ' If the box held text, clearing it fires txtResult_TextChanged, and ButtonState then
            ' disables Finish because the result name is blank.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Reads the form, validates the layer pair with CheckLayerSelection, runs SnapPolylines, and
    ''' shows ResultDialog at the wizard's top-left corner. The wizard closes and disposes itself on
    ''' every path.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim outTabName As String
        Dim targetLayName As String
        Dim reflayName As String
        Dim OnlyNodes As Boolean
        Dim toleranceText As String
        Dim treatType As Boolean
        Dim snapToVertexorEdge As String
        Dim snapToNewVertex As String
        Dim SnapZ As Boolean

        ' Created before validation, so it exists even when the check fails and no snapping runs.
        Dim etOut As New AlneRix.CYVOVOOutRun(True)

        targetLayName = cmbLay.Text
        reflayName = cmbRefLay.Text
        outTabName = txtResult.Text
        Dim targetMessage As String = ""
        'check layers and files
        Dim checkit As Boolean = App.InputValidator.CheckLayerSelection(targetLayName, targetMessage, reflayName)

        ' If the check fails, its message is shown in the shared ResultDialog and the wizard
        ' closes without snapping.
        If Not checkit Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = targetMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        Else ' parameters are Ok
            toleranceText = txtTolerance.Text
            treatType = chkKeepSourceSref.Checked
            ' The option buttons map as follows: opVertices gives "vertices", opNodes gives
            ' "nodes", opEdge gives "edges". If none is checked, the value falls back to
            ' "vertices".
            If opVertices.Checked = True Then
                OnlyNodes = False
                snapToVertexorEdge = "vertices"
            ElseIf opNodes.Checked = True Then
                OnlyNodes = True
                snapToVertexorEdge = "nodes"
            ElseIf opEdge.Checked = True Then
                OnlyNodes = False
                snapToVertexorEdge = "edges"
            Else
                OnlyNodes = False
                snapToVertexorEdge = "vertices"
            End If
            ' opV1 selects "vertices"; any other state gives "edges".
            If opV1.Checked = True Then
                snapToNewVertex = "vertices"
            Else : snapToNewVertex = "edges"
            End If
            SnapZ = chkSnapZ.Checked

            ' The tolerance text was checked by ButtonState as numeric and positive. Double.Parse
            ' accepts surrounding spaces and reads the number with the current culture. A return
            ' value of 0 counts as success.
            Dim res1 = etOut.SnapPolylines(targetLayName, reflayName, outTabName, Double.Parse(toleranceText), snapToVertexorEdge, snapToNewVertex, SnapZ, treatType)
            If res1 = 0 Then
                ' On success the output name is recorded with SaveResultPath; on failure
                ' ResultPath is blanked.
                App.ResultStore.SaveResultPath(outTabName)
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Object processing completed successfully"
            Else
                App.ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = "Complete processing with errors"
            End If
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            ' Shown modally, so the wizard closes only after the user dismisses the result dialog.
            Dim dlg = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
        End If

    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ButtonState()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        ButtonState()
    End Sub
    ''' <summary>
    ''' Runs checks in order: source not blank, source valid, result not blank, reference not blank,
    ''' reference valid, then tolerance. The first failure sets labMessage and disables Finish. For
    ''' example, valid layers with tolerance "0" or "abc" show the tolerance message and leave
    ''' Finish off.
    ''' </summary>
    Private Sub ButtonState()
        Dim layGeneralName = cmbLay.Text
        Dim resultName = txtResult.Text
        Dim layRefName = cmbRefLay.Text
        If Trim(layGeneralName).Length = 0 Then
            labMessage.Text = "Source layer must be selected"
            cmdFinish.Enabled = False
        ElseIf Not App.PathValidator.IsValidPath(layGeneralName) Then
            labMessage.Text = "Selected source layer not exists"
            cmdFinish.Enabled = False
        ElseIf Trim(resultName).Length = 0 Then 'check result layer name
            labMessage.Text = "Result feature name or file name must be defined"
            cmdFinish.Enabled = False
        ElseIf Trim(layRefName).Length = 0 Then
            labMessage.Text = "Reference layer must be selected"
            cmdFinish.Enabled = False
        ElseIf Not App.PathValidator.IsValidPath(layRefName) Then
            labMessage.Text = "Selected reference layer not exists"
            cmdFinish.Enabled = False
        Else
            ' The units label follows the source layer when chkKeepSourceSref is checked and the
            ' reference layer otherwise. It is refreshed before the tolerance check, so it updates
            ' even when the tolerance is invalid.
            If chkKeepSourceSref.Checked Then
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layGeneralName)
            Else
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layRefName)
            End If
            If IsNumeric(Trim(txtTolerance.Text)) Then
                Dim tol = Double.Parse(Trim(txtTolerance.Text))
                If tol <= 0 Then
                    labMessage.Text = "Positive value - tolerance have to be defined"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "Positive value - tolerance have to be defined"
                cmdFinish.Enabled = False
                Exit Sub
            End If
            ' fraOptions is hidden when the reference coordinate system is named "GEOGRAPHIC" or
            ' "LONG/LAT" and shown for any other name.
            Dim coordType = App.LayerService.GetCoordSysTypeName(layRefName)
            If coordType = "GEOGRAPHIC" Or coordType = "LONG/LAT" Then
                fraOptions.Visible = False
            Else
                fraOptions.Visible = True
            End If
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Works like cmdInputLayer_Click but filters with FilterSnapLayers and fills cmbRefLay. It
    ''' shares inputDialogPath, so each browse dialog starts where the last pick was made.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim etDialog As GeoCore.Tools.ValbeLix
            Dim fName As String
            Dim fitem As GeoCore.GeoFileItem
            etDialog = New GeoCore.Tools.ValbeLix
            Dim inputPath As String = App.AppGlobals.Settings.inputDialogPath
            etDialog.SetPath(inputPath)
            etDialog.Filter = AddressOf FilterSnapLayers
            etDialog.ShowDialog()
            fitem = etDialog.GeoFileItem
            If fitem Is Nothing Then Exit Sub
            fName = fitem.FullFeatureName
            If fitem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fitem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fitem.FullFileName)
            End If
            cmbRefLay.Items.Add(fName)
            Dim idx1 As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = idx1  'set index to just added item
            ButtonState()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts polyline or polygon items as reference layers.
    ''' </summary>
    Private Function FilterSnapLayers(item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polyline Or
            item.GeoItem.GeoType = GeoType.Polygon Or
            item.GeoItem.GeoType = GeoType.Polyline Or
            item.GeoItem.GeoType = GeoType.Polyline
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        ButtonState()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb As TextBox = sender
        Dim c As Char = e.KeyChar
        ' When FilterKeyChar returns True, setting Handled drops the typed character from the
        ' tolerance box.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, c, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        ButtonState()
    End Sub

    ''' <summary>
    ''' Refreshes the units label when the checkbox toggles, but only when both combos hold valid
    ''' names. Any exception is silently ignored.
    ''' </summary>
    Private Sub chkKeepSourceSref_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            If Trim(cmbLay.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then Exit Sub
            Dim layGeneralName = cmbLay.Text
            Dim layRefName = cmbRefLay.Text
            If Not App.PathValidator.IsValidPath(layGeneralName) Then Exit Sub
            If Not App.PathValidator.IsValidPath(layRefName) Then Exit Sub
            If chkKeepSourceSref.Checked Then
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layGeneralName)
            Else
                lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layRefName)
            End If
        Catch
        End Try
    End Sub
#End Region
End Class
