' Runs a Windows Forms wizard that takes a point layer and a result location from the user and
' starts a point-connection command on them. The constructor fills the input combo with point
' layers. The two browse buttons let the user add an input or choose an output through file
' dialogs, and remember the last folder in shared settings. Each change to the input, result,
' tolerance or count box runs checkDatasets, which enables Finish only when the input passes the
' path check and a result is set. Finish reads the tolerance, neighbour count and duplicate flag,
' calls ConnectPoints, and reports the outcome in the shared result dialog before closing.
Imports GeoCore

Public Class ConnectPointsWizard

    Dim sAppPath As String
    ''' <summary>
    ''' Geometry types accepted as input. It holds only Point and is passed to LoadLayers to decide
    ''' which layers fill the combo.
    ''' </summary>
    Dim inputValid As List(Of GeoType)

    Sub New()

        ' Workspace folder with a trailing backslash, used below to build the help page address.
        sAppPath = App.AppContext.Workspace.Info.DirectoryPath + "\"

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Navigate browser to file
        Dim helper As String = "file:///" + sAppPath + "\Help\GeoWizardsHelp.html#VelriVan/Points/connect_points.htm"
        ' helpBrowser exists only after InitializeComponent has run, so navigation has to come
        ' after that call.
        helpBrowser.Navigate(helper)

        ' This list must be built before FillInputCombo, which hands it to LoadLayers.
        inputValid = New List(Of GeoType)
        inputValid.Add(GeoType.Point)

        labMessage.Text = ""

        'Fill input combobox with list of point data
        FillInputCombo()

    End Sub
   
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim outString As String
            Dim gFileItem As GeoFileItem

            Dim fod As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            fod.SetPath(path)
            ' The dialog lists only items whose geometry type is Point.
            fod.Filter = AddressOf IsPointsFileItem
            Dim result As DialogResult = fod.ShowDialog
            gFileItem = fod.GeoFileItem

            ' Nothing means no item was chosen, so the combo and settings are left unchanged.
            If gFileItem Is Nothing Then
                Exit Sub
            End If

            outString = gFileItem.FullFeatureName
            ' A shapefile's full file name is remembered as the next dialog path. For any other
            ' type, only its directory is remembered.
            If gFileItem.FileType = GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = gFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(gFileItem.FullFileName)
            End If

            ' The layer is appended even if it is already listed. Selecting the last index makes
            ' the new entry the current input.
            cmbLay.Items.Add(outString)
            Dim lastcmbLay As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = lastcmbLay

            checkDatasets()



        Catch ex As Exception
            ' Any failure is shown in a message box and the wizard stays open.
            Dim result As MsgBoxResult = MsgBox(ex.Message)
        End Try
    End Sub

    Private Function IsPointsFileItem(ByVal fo As GeoCore.Tools.FileItem) As Boolean
        Return fo.GeoItem.GeoType = GeoType.Point
    End Function
    Private Function IsFileOrDir(ByVal fo As GeoCore.Tools.FileItem) As Boolean
        Return fo.GeoItem.FileType = GeoFileType.Shapefile Or fo.GeoItem.FileType = GeoFileType.Folder
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            Dim retStr As String
            ' Without an input layer, no output is asked for.
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox("Please choose a layer to run QC test", MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fod As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            fod.SetPath(path)
            ' The save dialog offers only shapefiles and folders.
            fod.Filter = AddressOf IsFileOrDir
            Dim fi As GeoFileItem = fod.Save

            If Not fi Is Nothing Then
                If fi.FileType = GeoFileType.FileGDB Then
                    ' Geodatabase output is addressed as "file\layer". Other output types use the
                    ' file name alone.
                    retStr = fi.FullFileName & App.AppGlobals.LayerSign & fi.LayerName
                    ' For a geodatabase, the remembered path is the geodatabase file itself rather
                    ' than its parent directory.
                    App.AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    retStr = fi.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fi.FullFileName)
                End If

                ' Only paths that pass the .of3 check go on to IsLayerFileValid. A path that fails
                ' that check is shown to the user and retStr is cleared.
                If App.PathValidator.IsValidPath(retStr, ".of3") = True Then
                    If Not App.LayerService.IsLayerFileValid(retStr) Then
                        Dim result As MsgBoxResult = MsgBox("Result Dataset " & retStr)
                        retStr = String.Empty
                    End If
                End If
            Else
                ' When no item is chosen, an empty string is passed on to BuildResultPath.
                retStr = String.Empty
            End If

            Dim LayFullPath As String
            ' The result box always gets BuildResultPath's value, even for an empty retStr.
            ' Setting it also fires txtResult_TextChanged.
            LayFullPath = App.LayerService.BuildResultPath(retStr)
            txtResult.Text = LayFullPath

            checkDatasets()

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' On error the result box is cleared, so checkDatasets keeps Finish disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Validates the input again, runs ConnectPoints with the form's settings, and always ends by
    ''' showing the result dialog and disposing the wizard, except when the count is rejected.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        'Use VelriVan interface to execute a command

        Dim objGWConnectPointsRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim strInput As String = Me.cmbLay.Text
        Dim strResult As String = Me.txtResult.Text

        Dim returnInfo As String = ""

        'Check to make sure input layer exists
        'in the event that connect points option was selected directly within a layer.
        If Not App.InputValidator.CheckLayerSelection(strInput, returnInfo, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = returnInfo
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
        Else

            Dim dTolerance As Double
            Dim iNumPoints As Integer
            Dim bAllowDuplicates As Boolean
            ' A non-numeric tolerance falls back to 0.0. For example, "2.5" gives 2.5 and "abc"
            ' gives 0.0.
            If IsNumeric(Trim(Me.txtTolerance.Text)) Then
                dTolerance = Convert.ToDouble(Me.txtTolerance.Text)
            Else
                dTolerance = 0.0
            End If

            If Not Me.txtNumPoints.Text = String.Empty Then
                ' The text must fit an Int16 (up to 32767), or the run is not started. Empty text
                ' falls back to one neighbour.
                Dim iParsed As Short
                ' For example, "40000" shows the message and returns, leaving the wizard open so
                ' the value can be corrected.
                If Not Short.TryParse(Me.txtNumPoints.Text, iParsed) Then
                    MsgBox("Number of points is not valid: " & Me.txtNumPoints.Text)
                    Exit Sub
                End If
                iNumPoints = iParsed
            Else
                iNumPoints = 1
            End If

            bAllowDuplicates = Me.chkDuplicates.Checked

            ' Call the connect points function
            ' The 4th param (tolerance) is in whatever the data's coordinate system units are in
            Dim iresult As Integer = objGWConnectPointsRun.ConnectPoints(strInput, strResult, iNumPoints, dTolerance, bAllowDuplicates)
            ' A return of 0 is treated as success. Only then is the result path stored. Any other
            ' value clears it.
            If iresult = 0 Then
                App.ResultStore.SaveResultPath(strResult)

                App.AppContext.MainForms.ResultDialog.labRes.Text = "The point-to-point connection was successfully run. The powerful function of the point-to-point connection creating new line segments between input dataset and point dataset has been executed."
            Else
                App.ResultStore.ResultPath = ""

                App.AppContext.MainForms.ResultDialog.labRes.Text = "There were nearly points found to make connection with given input layer. Please choose different input layer and adjust geo search distance. "
            End If
            ' The result dialog is placed at the wizard's top-left corner and shares the wizard's
            ' owner. It is modal, so closing the wizard waits until it is dismissed.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
        End If

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing in or selecting from the combo both re-run the validation.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkDatasets()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkDatasets()
    End Sub
    ''' <summary>
    ''' Rules are checked in order: input not empty, then the input passes the .of3 path check, then
    ''' result not empty. The first rule that fails sets the message and disables Finish. Tolerance
    ''' and count are not inspected here; Finish reads them.
    ''' </summary>
    Private Sub checkDatasets()

        Dim input As String = cmbLay.Text
        If Trim(input).Length = 0 Then
            labMessage.Text = "Input layer needs to be chosen"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim result As String = txtResult.Text

        Dim bIsValid As Boolean
        bIsValid = App.PathValidator.IsValidPath(input, ".of3")
        If bIsValid = False Then

            labMessage.Text = "Input layer needs to be a Point type"
            Me.cmdFinish.Enabled = False

        ElseIf Trim(result).Length = 0 Then

            labMessage.Text = "Result layer name needs to be valid"
            Me.cmdFinish.Enabled = False
        Else

            ' The units label is refreshed only when both input and result pass, so it shows the
            ' linear units of the current valid input.
            lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(input)

            labMessage.Text = ""
            Me.cmdFinish.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The returned Collection is 1-based, so the loop runs from 1 to Count.
    ''' </summary>
    Private Sub FillInputCombo()
        Dim cols As Collection = New Collection
        Try

            cols = App.LayerService.LoadLayers(inputValid)

            ' A Nothing or empty collection leaves the combo empty. Any exception is shown and the
            ' constructor carries on.
            If cols IsNot Nothing Then
                If cols.Count > 0 Then
                    Dim cNum As Integer = cols.Count
                    Dim idx As Integer
                    For idx = 1 To cNum
                        Me.cmbLay.Items.Add(cols.Item(idx))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tmpTextBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim tmpChar As Char = e.KeyChar

        ' Setting e.Handled to True drops the keystroke, so FilterKeyChar's return value decides
        ' which characters reach the tolerance box.
        e.Handled = App.NativeMethods.FilterKeyChar(tmpTextBox, tmpChar, False)

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        checkDatasets()

    End Sub

    Private Sub txtNumPoints_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumPoints.KeyPress
        Dim tmpTextBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim tmpChar As Char = e.KeyChar

        ' Same keystroke filtering, using the integer filter for the neighbour count box.
        e.Handled = App.NativeMethods.FilterIntegerKeyChar(tmpTextBox, tmpChar)
    End Sub

    Private Sub txtNumPoints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumPoints.TextChanged
        checkDatasets()
    End Sub
End Class
