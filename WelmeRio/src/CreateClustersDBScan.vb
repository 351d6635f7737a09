' Collects a polygon layer, an output location, a distance threshold and a minimum count, then
' passes them to CYVOVOOutRun.ClusterPointsDBScan and reports the outcome in the shared result
' dialog. Every edit to the layer combo, result box, tolerance or minimum count runs SetCmdFinish
' again, which checks the fields in a fixed order and shows the first problem in labMessage. The
' two file pickers save the last folder used in App.AppGlobals.Settings, so later dialogs open
' there. The constructor fills the combo with layers of the types in inputLayers.
Imports GeoCore
Imports GeoCore.Tools

''' <summary>
''' Tool window that collects an input polygon layer, an output path, a distance threshold and a
''' minimum point count, then runs DBSCAN clustering through CYVOVOOutRun. Finish stays disabled until
''' SetCmdFinish accepts every field.
''' </summary>
Public Class CreateClustersDBScan
    ''' <summary>
    ''' The help folder is the workspace directory plus "HelpTexts\". The constructor joins it
    ''' between two string-table entries to form the address the help browser opens.
    ''' </summary>
    Dim helpHTMfp As String = App.AppContext.Workspace.Info.DirectoryPath & "HelpTexts\"
    ''' <summary>
    ''' Geometry types passed to LoadLayers when the combo is filled; the constructor adds only
    ''' Polygon.
    ''' </summary>
    Private inputLayers As List(Of GeoType)

    Sub New()
        InitializeComponent()

        helpBrowser.Navigate(App.StringTable.Lookup(26263) & helpHTMfp & App.StringTable.Lookup(48775))

        inputLayers = New List(Of GeoType)
        inputLayers.Add(GeoType.Polygon)

        labMessage.Text = ""
        setComboLayers()
    End Sub


    ''' <summary>
    ''' Lets the user pick a layer from disk and adds it to the end of the combo, after the layers
    ''' loaded at startup. If the dialog returns no item, the combo is left unchanged.
    ''' </summary>
    Private Sub cmdSelectLayer(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            Dim gfi As GeoFileItem
            'Set file dialog box
            Dim dlg = New ValbeLix()
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(path)
            'Setting filter condition for files to be accepted by file dialog box
            dlg.Filter = AddressOf validRaster
            dlg.ShowDialog()
            gfi = dlg.GeoFileItem

            If gfi Is Nothing Then Exit Sub
            layerName = gfi.FullFeatureName

            ' For a shapefile the full file name is remembered as the input path; for any other
            ' type only its folder is remembered.
            If gfi.FileType = GeoFileType.ShapeFile Then
                App.AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(gfi.FullFileName)
            End If

            LayerComboBox.Items.Add(layerName)
            Dim valuer As Integer = LayerComboBox.Items.Count - 1
            ' Selecting the last index shows the new entry. Picking the same layer twice adds a
            ' second, duplicate entry.
            LayerComboBox.SelectedIndex = valuer

            SetCmdFinish()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Function validRaster(ByVal fileItem As FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoType.Polygon)
    End Function

    Private Function ValidVector(ByVal fileItem As FileItem) As Boolean
        Return (fileItem.GeoItem.FileType = GeoFileType.Shapefile) Or (fileItem.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Refuses to pick an output until the combo has text.
    ''' </summary>
    Private Sub cmdResult_Clik(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If LayerComboBox.Text = String.Empty Then
                MsgBox("Output features can´t be created until an input layer is selected", , "Error")
                Exit Sub
            End If
            Dim layerName As String
            Dim outFeature As GeoFileItem
            'Set file dialog box
            Dim dlg = New ValbeLix()
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(path)
            'Setting filter condition for files to be accepted by file dialog box
            dlg.Filter = AddressOf ValidVector
            outFeature = dlg.Save()

            If outFeature IsNot Nothing Then
                ' For a file geodatabase the name is the container path plus a string-table
                ' separator plus the layer name, and the container itself is remembered. Any other
                ' type uses the file path and remembers its folder.
                If outFeature.FileType = GeoFileType.FileGDB Then
                    layerName = outFeature.FullFileName & App.StringTable.Lookup(5310) & outFeature.LayerName
                    App.AppGlobals.Settings.outputDialogPath = outFeature.FullFileName
                Else
                    layerName = outFeature.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(outFeature.FullFileName)
                End If

                ' The layer file is checked only when IsValidPath accepts the name. If that check
                ' fails, a message is shown and the name is blanked. A name that IsValidPath
                ' rejects is passed on unchanged.
                If App.PathValidator.IsValidPath(layerName, App.StringTable.Lookup(1586)) = True Then
                    Dim res As Boolean = App.LayerService.IsLayerFileValid(layerName)
                    If res = False Then
                        MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If
            ' BuildResultPath receives an empty string when the dialog was cancelled or the file
            ' check failed. Setting txtResult fires its TextChanged handler, which runs
            ' SetCmdFinish again.
            Dim strx As String = App.LayerService.BuildResultPath(layerName)
            Me.txtResult.Text = strx

            SetCmdFinish()

        Catch ex As Exception
            ' Clearing the result box on error fires TextChanged, and SetCmdFinish then disables
            ' Finish.
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try

    End Sub


    ''' <summary>
    ''' Checks the layer choice again before running. If the check fails, the message is shown in
    ''' the result dialog and this form closes without clustering.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim g2 As New AlneRix.CYVOVOOutRun(True, "CreateClustersDBScan")

        Dim srcPath As String = LayerComboBox.Text
        Dim dstPath As String = txtResult.Text
        Dim resMess As String = ""
        Dim ok As Boolean = App.InputValidator.CheckLayerSelection(srcPath, resMess, "")
        If ok = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = resMess
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim res = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' Finish is enabled only after SetCmdFinish has accepted both fields, so these conversions
        ' receive text already checked to be a positive number and a positive whole number.
        Dim Tolerance As Double = Convert.ToDouble(txtTolerance.Text)
        Dim MinPoints As Int32 = Convert.ToInt32(txtMinPoints.Text)

        Dim OutTypeShape As String
        ' The output geometry is "Point" when opPoint is checked and "Polygon" otherwise.
        If opPoint.Checked = True Then
            OutTypeShape = "Point"
        Else
            OutTypeShape = "Polygon"
        End If

        Dim res1 As Integer = g2.ClusterPointsDBScan(srcPath, dstPath, Tolerance, MinPoints, OutTypeShape)
        ' A return of 0 counts as success and stores the output path through SaveResultPath. Any
        ' other value clears ResultPath and shows a different string-table message.
        If res1 = 0 Then
            App.ResultStore.SaveResultPath(dstPath)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The result dialog opens modally at this form's top-left corner with the same owner. This
        ' form is closed and disposed afterwards, so each run needs a new instance.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim res2 = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Closes the form without running anything. Unlike the Finish path, it does not call Dispose.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmbLayer_SelectedValueChanged(sender As Object, e As EventArgs) Handles LayerComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing a layer name by hand also runs SetCmdFinish again. Choosing an item changes Text too,
    ''' so the empty SelectedIndexChanged handler is not needed for this.
    ''' </summary>
    Private Sub cmbLayer_TextChanged(sender As Object, e As EventArgs) Handles LayerComboBox.TextChanged
        SetCmdFinish()
    End Sub
    Private Sub txtPathResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        SetCmdFinish()
    End Sub

    ''' <summary>
    ''' Checks the fields in this order: layer text not blank, layer accepted by IsValidPath, result
    ''' path not blank, tolerance greater than zero, minimum count a positive whole number. The
    ''' first failure sets labMessage, disables Finish and returns. For example, a valid layer and
    ''' path with tolerance "0" stops at the tolerance check.
    ''' </summary>
    Sub SetCmdFinish()
        Dim feature As String = Me.LayerComboBox.Text
        Dim resu As String = Me.txtResult.Text

        If Trim(feature).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim ok As Boolean = App.PathValidator.IsValidPath(feature, App.StringTable.Lookup(1586))
        If ok = False Then
            labMessage.Text = "File does not have spatial reference"
            cmdFinish.Enabled = False
            Exit Sub
        End If


        If Trim(resu).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed from the layer's spatial reference only after the layer and
        ' result checks pass. It therefore shows the units of the chosen layer while the numbers
        ' are being entered.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(feature)

        Dim Tolerance As Double
        ' IsNumeric filters the text before conversion. For example, "-2" is numeric but fails the
        ' <= 0 test, while "abc" reaches the Else branch; both show the same message.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Tolerance = Convert.ToDouble(Trim(txtTolerance.Text))
            If Tolerance <= 0 Then
                labMessage.Text = App.StringTable.Lookup(48169)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(48169)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim MinPoints As Double
        Dim parsedMinPoints As Integer
        If Integer.TryParse(Trim(txtMinPoints.Text), parsedMinPoints) Then
            ' Only whole numbers that fit an Int32 are accepted. For example, "0" is rejected
            ' below, while decimal text such as "1.5" is rejected as not a whole number.
            MinPoints = parsedMinPoints
            If MinPoints <= 0 Then
                labMessage.Text = App.StringTable.Lookup(48692)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(48692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Any error while loading layers is shown in a message box, leaving the list empty or partly
    ''' filled.
    ''' Collection items are indexed from 1.
    ''' </summary>
    Private Sub setComboLayers()
        Dim layerNames = New Collection
        Try
            ' If LoadLayers returns Nothing or an empty collection, the combo keeps only what it
            ' already holds.
            layerNames = App.LayerService.LoadLayers(inputLayers)
            If layerNames IsNot Nothing Then
                If layerNames.Count > 0 Then
                    For i = 1 To layerNames.Count
                        LayerComboBox.Items.Add(layerNames.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBx As TextBox = sender
        Dim keyChar As Char = e.KeyChar
        ' FilterKeyChar decides whether to suppress the key. Setting Handled to True stops the
        ' character from reaching the box.
        e.Handled = App.NativeMethods.FilterKeyChar(txtBx, keyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        SetCmdFinish()
    End Sub

    Private Sub txtMinPoints_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinPoints.KeyPress
        Dim txtBx As TextBox = sender
        Dim keyChar As Char = e.KeyChar
        ' Uses the integer-only filter. Text pasted into the box does not raise KeyPress, so the
        ' TryParse in SetCmdFinish is the final check.
        e.Handled = App.NativeMethods.FilterIntegerKeyChar(txtBx, keyChar)
    End Sub

    Private Sub txtMinPoints_TextChanged(sender As Object, e As EventArgs) Handles txtMinPoints.TextChanged
        SetCmdFinish()
    End Sub
End Class
