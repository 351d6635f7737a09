Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools

Public Class BufferPolylinesNoOverlapsWizard

    Dim helpPath As String             'path to the help file
    Dim validsGeoTypes As List(Of GeoType)

    Public Sub New()

        ' The help page is loaded from the Help folder under the workspace directory.
        helpPath = App.AppContext.Workspace.Info.DirectoryPath & "\Help"
        InitializeComponent()
        Dim thisHTML As String = "file://" & helpPath & "\BuffNOV.html"
        helpBrowser.Navigate(thisHTML)
        validsGeoTypes = New List(Of GeoType)
        validsGeoTypes.Add(GeoType.Polyline)

        ' set up labels
        labMessage.Text = ""

        ' Make precisions options
        Dim minIndex As Integer
        cmbPrecision.Items.Clear()
        minIndex = cmbPrecision.Items.Add("minOfXYZ")
        cmbPrecision.Items.Add("maxOfXYZ")
        cmbPrecision.Items.Add("matchXYZs")
        ' On a DropDownList, setting Text selects the matching item, so "minOfXYZ" is the default.
        cmbPrecision.Text = "minOfXYZ"
        Call populateDialogControls()
    End Sub

    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layName As String
            Dim geoFileItem As GeoFileItem

            Dim fileDialog As ValbeLix = New ValbeLix
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(path)
            fileDialog.Filter = AddressOf myFilter
            fileDialog.ShowDialog()
            geoFileItem = fileDialog.GeoFileItem
            If geoFileItem Is Nothing Then Exit Sub
            layName = geoFileItem.FullFeatureName
            ' A file geodatabase is remembered as itself, since the next dialog opens inside it;
            ' other layers remember their containing folder.
            If geoFileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' The picked layer is appended even if already listed; selecting it fires TextChanged,
            ' which refills the field lists.
            cmbLay.Items.Add(layName)
            Dim maxIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = maxIndex
            setControls()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Only show Line layers
    ''' </summary>
    ''' <param name="ifi"></param>
    ''' <returns></returns>
    Private Function myFilter(ByVal ifi As FileItem) As Boolean
        ' Only line layers can be picked as input.
        Return ifi.GeoItem.GeoType = GeoType.Polyline
    End Function

    Private Function mySaveFilter(ByVal ifi As FileItem) As Boolean
        ' Outputs can only go to a file geodatabase or shapefiles.
        Return ifi.GeoItem.FileType = GeoFileType.FileGDB Or _
            ifi.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            'Output Layer
            If cmbLay.Text = String.Empty Then
                Dim msgr As MsgBoxResult = MsgBox("No Input Layer for operation", MsgBoxStyle.OkOnly, "Input Layer")
                Exit Sub
            End If
            Dim thisLayer As String
            Dim exists, ok As Boolean

            Dim geoFileItem As GeoFileItem
            Dim fileDialog As ValbeLix = New ValbeLix
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(path)
            fileDialog.Filter = AddressOf mySaveFilter
            geoFileItem = fileDialog.Save
            If geoFileItem IsNot Nothing Then
                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the geodatabase path plus "\" plus the
                    ' layer name.
                    thisLayer = geoFileItem.FullFileName & "\" & geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    thisLayer = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If
                ok = App.PathValidator.IsValidPath(thisLayer, "")
                If ok Then
                    ' Only a path that passes IsValidPath is checked for an existing layer; a
                    ' failing check clears the entry.
                    exists = App.LayerService.IsLayerFileValid(thisLayer)
                    If exists Then
                    Else
                        Dim msgr As MsgBoxResult = MsgBox("Invalid specification: " & thisLayer)
                        thisLayer = String.Empty
                    End If
                End If
            Else
                thisLayer = String.Empty
            End If

            ' construct the specification with the layer we just acquired
            Dim msg1 As String = App.LayerService.BuildResultPath(thisLayer)
            txtResult.Text = msg1
            ' Realize the button and check everything else for enabling the finish button
            setControls()

        Catch ex As Exception
            Dim msgr As MsgBoxResult = MsgBox(ex.Message)
            ' Emptying the result fires TextChanged, so setControls disables Run after a failed
            ' pick.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        ' get and process input data

        Dim oB As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, "btn2LayerFromOne")
        Dim inputlayerName As String = cmbLay.Text
        Dim outputLayer As String = txtResult.Text
        ' check the input layer selection
        Dim msg1 As String = ""
        Dim ok As Boolean = App.InputValidator.CheckLayerSelection(inputlayerName, msg1, "")
        If Not ok Then
            ' The result dialog is placed over the wizard and owned by the wizard's owner before
            ' the wizard closes.
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg1
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()

            ' put the wizard form away since can't display the help form any where
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' get the field names
        Dim parentIDField As String = cmbPgIDField.Text
        Dim bufferDistField As String = cmbBufferField.Text
        ' get the buffer distance
        Dim minDist As Double
        ' Without a distance field the run needs this text to be numeric;
        ' otherwise it stops here without a message.
        If IsNumeric(txtBufferDist.Text) Then
            minDist = Convert.ToDouble(txtBufferDist.Text)
        ElseIf bufferDistField.Length = 0 Then
            Exit Sub
        End If
        Dim precision As String = cmbPrecision.Text
        Dim pp As String = precision.ToUpper
        ' The precision choice is passed uppercased, so "minOfXYZ" goes out as "MINOFXYZ"; the
        ' combo items must keep these spellings.
        Dim result As Integer = oB.BufferPolylinesNoOverlaps(inputlayerName, outputLayer, parentIDField, minDist, bufferDistField, pp)
        ' A zero result means the output was written; only then is its path stored.
        If result = 0 Then
            App.ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Output written to: "
        Else
            ' Any other result clears the stored path so no failed output is offered.
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Failed to create output"
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' put the wizard form away since can't display the help form any where
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' TextChanged fires for both typed names and list picks, so the field lists and Run button
    ''' follow either way.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        populateFieldComboBoxes()
        setControls()
    End Sub

    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        setControls()
    End Sub


    ''' <summary>
    ''' Runs the checks in order; the first failing one shows its message and disables Run, and only
    ''' when all pass is the message cleared and Run enabled.
    ''' </summary>
    Private Sub setControls()
        Dim inLay As String = cmbLay.Text
        Dim msg As String
        Dim bufferDistEntry As String

        ' check input file name for zero length
        If Trim(inLay).Length = 0 Then
            labMessage.Text = "Set input layer to create output"
            cmdFinish.Enabled = False                            ' nothing to do yet, need a layer name before results can happen
            Exit Sub
        End If

        ' is it a valid layer path?
        Dim intolay As String = inLay
        If Not App.PathValidator.IsValidPath(intolay, "") Then
            labMessage.Text = "No level two data found in Input folder for "
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Units are shown only once the input path passes validation.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inLay)

        ' check result layer for something
        msg = txtResult.Text
        If Trim(msg).Length = 0 Then
            labMessage.Text = "Set result layer to create to use Run button"
            cmdFinish.Enabled = False                            ' nothing to do yet, need a layer name before results can happen
            Exit Sub
        End If

        ' do we have a buffer distance or buffer distance field
        If cmbBufferField.Text.Length = 0 Then
            ' is there a buffer distance?
            If Trim(txtBufferDist.Text).Length = 0 Then       ' some distance required
                labMessage.Text = "Set the value of buffer distance"
                cmdFinish.Enabled = False
                Exit Sub
            End If
            bufferDistEntry = Trim(txtBufferDist.Text)
            If Not IsNumeric(bufferDistEntry) Then
                labMessage.Text = "Set the value of buffer distance"
                cmdFinish.Enabled = False
                Exit Sub
            End If
            Dim bufferDist As Double = Convert.ToDouble(bufferDistEntry)
            ' Zero and negative distances are rejected; with a distance field, each row's value
            ' must be greater than zero instead.
            If bufferDist <= 0 Then                                       ' buffer distance must be greater than zero
                labMessage.Text = "Buffer distance and be greater than ZERO!"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            ' There is a buffer distance field shown in combobox. Is there a valid buffer distance value in each row?
            Dim ok As Boolean = App.FieldService.CheckFieldExistence(inLay, cmbBufferField.Text)
            If Not ok Then
                labMessage.Text = "Value of buffer distance field must be greater than zero in every row!"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' have we selected parent ID field from input layer?
        If Trim(cmbPgIDField.Text).Length = 0 Then
            labMessage.Text = "Selecting a Parent ID Field is required"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' looks good, turn all the other controls back on
        labMessage.Text = ""
        cmdFinish.Enabled = True                            ' everything looks good, let cmdFinish finish
    End Sub

    Private Sub cmbPgIDField_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbPgIDField.TextChanged, cmbPgIDField.SelectedIndexChanged
        setControls()
    End Sub

    Private Sub lblNameOnly_TextChanged(sender As System.Object, e As System.EventArgs)
        ' construct the final layer
        setControls()
    End Sub

    Private Sub populateDialogControls()
        ' Fill the layer combo box with the available line layers
        Dim lays As Collection = New Collection
        ' A failure while loading is shown in a message box and leaves the list as far as it got.
        Try
            lays = App.LayerService.LoadLayers(validsGeoTypes)
            If lays IsNot Nothing Then
                Dim index As Integer
                If lays.Count > 0 Then
                    ' The layer list is a VB Collection, so indexing starts at 1.
                    For index = 1 To lays.Count
                        cmbLay.Items.Add(lays(index))
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub populateFieldComboBoxes()
        Dim lay As String

        lay = cmbLay.Text
        If lay.Length = 0 Then Exit Sub

        ' Do Parent ID field
        cmbPgIDField.Items.Clear()
        ' Clearing the text drops any field name from the previous layer before the new list is
        ' filled.
        cmbPgIDField.Text = ""
        Dim lists As List(Of String) = App.FieldService.GetFieldNamesList(lay, "ftGUID", False)
        If lists Is Nothing Then Exit Sub
        For Each item As String In lists
            cmbPgIDField.Items.Add(item)
        Next

        ' Do Buffer Distance field
        cmbBufferField.Items.Clear()
        ' Same reset for the distance field, so setControls does not validate a field from another
        ' layer.
        cmbBufferField.Text = ""
        Dim minDistlists As List(Of String) = App.FieldService.GetFieldNamesList(lay, "ftDouble", False)
        If minDistlists Is Nothing Then Exit Sub
        For Each minDistField As String In minDistlists
            cmbBufferField.Items.Add(minDistField)
        Next

    End Sub

    Private Sub minDistField_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub txtBufferDist_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferDist.KeyPress
        ' Check key whether numeric or not
        Dim txtBufferDist As TextBox = DirectCast(sender, TextBox)
        Dim KeyCodes As Char = e.KeyChar
        ' When FilterKeyChar returns True the key is marked handled and does not reach the box.
        e.Handled = App.NativeMethods.FilterKeyChar(txtBufferDist, KeyCodes, False)
    End Sub

    Private Sub txtBufferDist_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBufferDist.TextChanged
        setControls()
    End Sub

    Private Sub cmbBufferField_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBufferField.SelectedIndexChanged
        setControls()
    End Sub
End Class
