' Drives a Windows Forms wizard that gathers the inputs for a shortest-path run and hands them to
' AlneRix.CYVOVOOutRun.ShortestPath. The user picks a network file, a point layer of starts, an
' optional point barrier layer with a direction field, a sort field and order, a tolerance and a
' result path. Each picker writes its choice into a text box or combo box, and the Finish handler
' reads only those controls. Changes to the network, layer, tolerance or barrier rerun CheckParam,
' the only code here that enables Finish. Input and output dialog folders are remembered in
' AppGlobals.Settings between picks.
Imports GeoCore
Imports GeoCore.Tools
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports OSGeo.GDAL
Imports System.IO
Imports System.Collections.ObjectModel
Imports System
Imports App


Public Class ShortestPathDijkstraWizard

    ''' <summary>
    ''' Built once per form instance from the workspace directory plus a looked-up string; the help
    ''' browser uses it as its base address.
    ''' </summary>
    Dim startDir As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to choose which layers fill the start-layer
    ''' list; filled in the constructor before LoadLayInput runs.
    ''' </summary>
    Dim cmbInputLayerType As List(Of GeoType)

    ''' <summary>
    ''' Geometry types that LoadLayBarrier passes to LayerService.LoadLayers for the barrier list.
    ''' </summary>
    Dim cmbInputNetworkType As List(Of GeoType)

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' The page is empty apart from a base element pointing at startDir, so relative references
        ' in the browser's document resolve against that folder.
        Dim MMurl$ = "<!DOCTYPE HTML><html><head><base href=""" & startDir & """ /></head><body>"
        helpBrowser.DocumentText = MMurl

        ' Both the start-location list and the barrier list only offer point layers.
        cmbInputLayerType = New List(Of GeoType)
        cmbInputLayerType.Add(GeoType.Point)

        cmbInputNetworkType = New List(Of GeoType)
        cmbInputNetworkType.Add(GeoType.Point)

        labMessage.Text = ""

        ' Both type lists must exist before these loads, since each load passes its list to
        ' LayerService.LoadLayers.
        Call LoadLayInput()

        Call LoadLayBarrier()


    End Sub

    'Input layer selection
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        ' A start layer can only be chosen after a network is set.
        If txtInputNetwork.Text = String.Empty Then
            Dim MyMsgBoxResult As MsgBoxResult = MsgBox("No Data Source is set !", MsgBoxStyle.OkOnly, "WARNING")
            Exit Sub
        End If

        Try
            Dim ss As String

            Dim fSelected As New Tools.ValbeLix
            Dim inpdir$ = AppGlobals.Settings.inputDialogPath
            fSelected.SetPath(inpdir)

            'Point layers only
            fSelected.Filter = Function(x) x.GeoItem.GeoType = GeoType.Point

            fSelected.ShowDialog()
            Dim geoItem = fSelected.GeoFileItem

            If geoItem Is Nothing Then Exit Sub

            ss = geoItem.FullFeatureName
            ' For a file geodatabase the remembered folder is the geodatabase itself, so the next
            ' dialog opens inside it; for other files it is the containing folder.
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' Items.Add does not reject duplicates, so picking the same layer twice adds a second
            ' entry; the newest one is selected, and the sort-field fill and CheckParam then read
            ' it through cmbLay.Text.
            cmbLay.Items.Add(ss)
            Dim a As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = a

            ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbSortField, cmbLay.Text)

            Call CheckParam()

        Catch ex As Exception
            Dim MyMsgBoxResult As MsgBoxResult = MsgBox(ex.Message)
        End Try

    End Sub

    'Result layer selection
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            ' A result can only be chosen once both the network and the start layer are set.
            If txtInputNetwork.Text = String.Empty Or cmbLay.Text = String.Empty Then
                Dim MyMsgBoxResult As MsgBoxResult = MsgBox("Input Network or Layer Not set !", MsgBoxStyle.OkOnly, "WARNING")
                Exit Sub
            End If

            Dim ss As String

            Dim fSelected As New Tools.ValbeLix
            Dim outdir$ = AppGlobals.Settings.outputDialogPath
            fSelected.SetPath(outdir)

            ' Only file geodatabase or shapefile targets are offered in the save dialog.
            fSelected.Filter = Function(x) x.GeoItem.FileType = GeoFileType.FileGDB Or x.GeoItem.FileType = GeoFileType.Shapefile

            Dim res As GeoCore.GeoFileItem = fSelected.Save()

            If Not res Is Nothing Then

                If res.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase result is addressed as the geodatabase path, then
                    ' AppGlobals.LayerSign, then the layer name.
                    ss = res.FullFileName & AppGlobals.LayerSign & res.LayerName
                    AppGlobals.Settings.outputDialogPath = res.FullFileName

                Else
                    ss = res.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(res.FullFileName)
                End If

                ' Only a path that passes PathValidator.IsValidPath is further checked with
                ' LayerService.IsLayerFileValid; failing that second check shows a message and
                ' discards the path.
                Dim controlOverwrite As Boolean = PathValidator.IsValidPath(ss, StringTable.Lookup(1586))
                If controlOverwrite = True Then
                    Dim controlFileSize As Boolean = LayerService.IsLayerFileValid(ss)

                    If controlFileSize = False Then
                        MsgBox(StringTable.Lookup(45431) & ss)
                        ss = String.Empty
                    End If
                End If

            Else
                ss = String.Empty
            End If

            ' Runs even when ss is empty after a cancel or a failed check, so txtResult always
            ' shows whatever BuildResultPath makes of the final value.
            Dim mym As String = LayerService.BuildResultPath(ss)
            txtResult.Text = mym
            Call CheckParam()

        Catch ex As Exception
            Dim MyMsgBoxResult As MsgBoxResult = MsgBox(ex.Message)
            ' On an exception the result box is cleared rather than left holding an earlier path.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        ' The run object is created first; every value below is read straight from the controls at
        ' click time.
        Dim outRun As New AlneRix.CYVOVOOutRun(True, "ShortestPathDijkstra")

        Dim LineLayer As String
        Dim InputNetwork As String
        Dim ResultLayer As String
        Dim Tolerance As Double
        Dim barrier As String
        Dim Direction As String
        Dim cmbDirection As String
        Dim sortOrder As String


        LineLayer = cmbLay.Text
        InputNetwork = txtInputNetwork.Text
        ResultLayer = txtResult.Text
        ' If the text is not numeric, Tolerance keeps its default of 0; CheckParam keeps Finish
        ' disabled while the tolerance text is not numeric.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Tolerance = CDbl(Trim(txtTolerance.Text))
        End If

        ' Barrier and direction may be empty strings; CheckParam validates the barrier only when
        ' one is given.
        barrier = cmbBarrier.Text
        Direction = cmbBarrierDirection.Text

        ' cmbDirection holds the sort field name and is passed in the sort-field position.
        cmbDirection = cmbSortField.Text

        ' Any state other than opAsc checked yields descending order.
        If opAsc.Checked Then
            sortOrder = "Asc"
        Else
            sortOrder = "Desc"
        End If

        Dim res = outRun.ShortestPath(InputNetwork, LineLayer, ResultLayer, Tolerance, barrier, Direction, cmbDirection, sortOrder)

        ' A return of 0 selects one result message; any other value selects another and also
        ' clears ResultStore.ResultPath, so no result path is kept from this run.
        If res = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If


        ' The shared result dialog is placed over this wizard and given the wizard's owner before
        ' it is shown modally; the wizard closes and disposes only after the dialog returns.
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

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged

        ' Typed names and list selections both refresh the sort-field list from the layer named in
        ' the box, then recheck.
        ComboBoxHelper.FillCoboboxWithAllFieldNames(cmbSortField, cmbLay.Text)
        Call CheckParam()

    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        Call CheckParam()
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, showing its message and
    ''' disabling Finish; only when all pass is the message cleared and Finish enabled. For example,
    ''' with a network and a valid layer but tolerance text "abc", the tolerance message shows and
    ''' the barrier is never examined.
    ''' </summary>
    Private Sub CheckParam()

        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(80636)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim NameToCheck As String = cmbLay.Text

        If Trim(NameToCheck).Length = 0 Then
            labMessage.Text = StringTable.Lookup(84632)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not PathValidator.IsValidPath(NameToCheck, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            labMessage.Text = StringTable.Lookup(82371)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The barrier is optional: an empty barrier skips its validation.
        If cmbBarrier.Text <> "" Then
            If Not PathValidator.IsValidPath(cmbBarrier.Text, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(80681)
                cmdFinish.Enabled = False
                Exit Sub
            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub
    ''' <summary>
    ''' Any exception leaves the items added so far and is shown in a message box.
    ''' </summary>
    Private Sub LoadLayInput()

        Dim inputCollect As New Collection

        Try
            inputCollect = LayerService.LoadLayers(cmbInputLayerType)

            If inputCollect Is Nothing Then Exit Sub

            ' Collection is 1-based, so items run from 1 to Count; an empty collection adds
            ' nothing.
            Select Case inputCollect.Count
                Case Is > 0
                    For j = 1 To inputCollect.Count
                        Me.cmbLay.Items.Add(inputCollect.Item(j))
                    Next

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub LoadLayBarrier()

        Dim inputCollect As New Collection

        Try
            inputCollect = LayerService.LoadLayers(cmbInputNetworkType)

            If inputCollect Is Nothing Then Exit Sub

            Select Case inputCollect.Count

                Case Is > 0
                    ' Same 1-based walk as LoadLayInput, filling the barrier list instead.
                    For j = 1 To inputCollect.Count
                        Me.cmbBarrier.Items.Add(inputCollect.Item(j))
                    Next
            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    'Load Shapefile source into txtInputNetwork
    Private Sub cmdInputNetwork_Click(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim ss As String
            Dim path As String = AppGlobals.Settings.inputDialogPath

            ' The filter string comes from the string table, and the dialog only accepts an
            ' existing file in an existing folder.
            Dim open As New OpenFileDialog With {.Filter = StringTable.Lookup(80821),
                                                 .DefaultExt = ".mdb",
                                                 .CheckPathExists = True,
                                                 .CheckFileExists = True,
                                                 .InitialDirectory = path,
                                                 .FilterIndex = 0,
                                                 .Title = "Input Network: selection"}
            ' Cancelling stores an empty path; if the box held one before, its TextChanged handler
            ' then runs CheckParam, which disables Finish.
            If open.ShowDialog() = DialogResult.OK Then
                ss = open.FileName
                ' Only a confirmed pick updates the remembered input folder.
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(open.FileName)
            Else
                ss = String.Empty
            End If
            txtInputNetwork.Text = ss

        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub
    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged

        ' Each edit rechecks, so Finish toggles as the tolerance text becomes numeric or not.
        CheckParam()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim numTextbox As TextBox
        numTextbox = CType(sender, TextBox)

        Dim chKey As Char = e.KeyChar
        ' When FilterKeyChar returns True the keystroke is marked handled and never reaches the
        ' box.
        e.Handled = NativeMethods.FilterKeyChar(numTextbox, chKey, False)

    End Sub

    Private Sub cmdSelectBarrier_Click(sender As Object, e As EventArgs) Handles cmdSelectBarrier.Click
        ' As with start layers, a barrier can only be picked after a network is set.
        If txtInputNetwork.Text = String.Empty Then
            MsgBox("No Data Source is set !", MsgBoxStyle.OkOnly, "WARNING")
            Exit Sub
        End If

        Try
            Dim ss As String

            Dim FSelected As New Tools.ValbeLix
            Dim inpdir$ = AppGlobals.Settings.inputDialogPath
            FSelected.SetPath(inpdir)

            'Point layers only
            FSelected.Filter = Function(x) x.GeoItem.GeoType = GeoType.Point

            FSelected.ShowDialog()
            Dim geoItem = FSelected.GeoFileItem

            If geoItem Is Nothing Then Exit Sub

            ss = geoItem.FullFeatureName
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' The picked barrier is appended and selected, then the direction list is rebuilt from
            ' that layer before the recheck.
            Dim ia = cmbBarrier.Items.Add(ss)
            Dim a As Integer = cmbBarrier.Items.Count - 1
            cmbBarrier.SelectedIndex = a

            ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))

            Call CheckParam()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the barrier text also rebuilds the direction list, from an empty layer name. Every
    ''' barrier text change, typed or cleared, rechecks the parameters.
    ''' </summary>
    Private Sub cmbBarrier_TextChanged(sender As Object, e As EventArgs) Handles cmbBarrier.TextChanged

        ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))
        Call CheckParam()

    End Sub
End Class
