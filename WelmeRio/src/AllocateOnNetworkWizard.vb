' Collects the inputs for an allocation run on a network and then starts it: a network .mdb file,
' a polyline facilities layer, a polyline reference layer, optional point barriers, two output
' paths and numeric settings. The constructor fills the three layer combos from App.LayerService.
' Browse buttons append further layers picked through GeoCore dialogs and remember the last input
' or output folder in App.AppGlobals.Settings. Most text changes funnel into LayerCompleted, which
' re-checks the inputs in a fixed order and enables Finish only when all of them pass. Finish
' reads the controls, calls AllocateBasedOnNetwork and reports the outcome through the shared
' result dialog.
Imports System.IO

Public Class AllocateOnNetworkWizard

#Region "Fields"
    ''' <summary>
    ''' Built when the form is constructed, before the constructor body runs, by joining the
    ''' workspace directory and the file name with no separator, so DirectoryPath must already end
    ''' with one.
    ''' </summary>
    Private helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & "alloconntkhlp.html"
    ''' <summary>
    ''' Geometry lists passed to LoadLayers: lay and RefLay both request polyline layers for the
    ''' facilities and reference combos, and barrierLay requests point layers for the barrier combo.
    ''' </summary>
    Private lay As List(Of GeoCore.GeoType)
    Private RefLay As List(Of GeoCore.GeoType)
    Private barrierLay As List(Of GeoCore.GeoType)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' InitializeComponent must run first because every later step touches designer controls; the
    ''' GeoType lists must be built before the Populate calls, which pass them to LoadLayers.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' Create Help page 
        Dim helpAddress As String = "file:///" & helpFile & App.StringTable.Lookup(80953)
        ' The help page is a local file URL, and the looked-up string is appended directly after
        ' the file name.
        helpBrowser.Navigate(helpAddress)

        ' Build GeoTypes lists 
        lay = New List(Of GeoCore.GeoType)
        lay.Add(GeoCore.GeoType.Polyline)
        RefLay = New List(Of GeoCore.GeoType)
        RefLay.Add(GeoCore.GeoType.Polyline)
        barrierLay = New List(Of GeoCore.GeoType)
        barrierLay.Add(GeoCore.GeoType.Point)

        ' Clear message 
        labMessage.Text = ""

        ' Populate Data layers combos 
        Call PopulateLayList()
        Call PopulateRefLayList()
        Call PopulateBarriers()

    End Sub

#End Region

#Region "Properties"


#End Region

#Region "Populate Routines"


    '--------------------------------------------------------------------------- 
    ' Populates combo boxes with facilities layers  
    '--------------------------------------------------------------------------- 
    Private Sub PopulateLayList()
        ' The new Collection is replaced by LoadLayers. An exception leaves the combo empty
        ' and is shown in a message box.
        Dim colRecSet As New Collection
        Try
            colRecSet = App.LayerService.LoadLayers(Me.lay)
            If colRecSet IsNot Nothing Then
                ' Select Case True with a single Case acts as an If, so the loop runs only when
                ' LoadLayers returned at least one layer. Collection is one-based, hence 1 To
                ' Count; a Count of 3 adds items 1, 2 and 3.
                Select Case True
                    Case colRecSet.Count > 0
                        For i As Integer = 1 To colRecSet.Count
                            Me.cmbLay.Items.Add(colRecSet.Item(i))
                        Next i
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '------------------------------------------------------------------------------ 
    ' Populates combo boxes with polyline layers  
    '------------------------------------------------------------------------------ 
    Private Sub PopulateRefLayList()
        ' Same pattern as PopulateLayList, filling cmbRefLay from the polyline list in RefLay.
        Dim colRecSet As New Collection
        Try
            colRecSet = App.LayerService.LoadLayers(Me.RefLay)
            If colRecSet IsNot Nothing Then
                Select Case True
                    Case colRecSet.Count > 0
                        For i As Integer = 1 To colRecSet.Count
                            Me.cmbRefLay.Items.Add(colRecSet.Item(i))
                        Next i
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the barrier combo with the layers LoadLayers returns for barrierLay. Failures are
    ''' shown in a message box as in the routines above.
    ''' </summary>
    Private Sub PopulateBarriers()
        Dim colRecSet As New Collection
        Try
            colRecSet = App.LayerService.LoadLayers(Me.barrierLay)
            If colRecSet IsNot Nothing Then
                Select Case True
                    Case colRecSet.Count > 0
                        For i As Integer = 1 To colRecSet.Count
                            Me.cmbBarrier.Items.Add(colRecSet.Item(i))
                        Next i
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


#End Region

#Region "File Filters"

    ''' <summary>
    ''' Filter delegates for the GeoCore dialog, each returning True for an item the dialog should
    ''' offer. CheckLayFile and CheckRefLayFile both admit polyline items only.
    ''' </summary>
    Private Function CheckLayFile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    ''' <summary>
    ''' Output files are limited to MapInfo or Shapefile formats, whatever their geometry.
    ''' </summary>
    Private Function CheckOutFile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.MapInfo Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Function CheckRefLayFile(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

#End Region

#Region "Click/Changed Event Routines"

    '------------------------------------------------ 
    '   Select Input Facilities Layer by name 
    '------------------------------------------------ 
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            ' Customized CYVOVO File dialog
            Dim fd As New GeoCore.Tools.ValbeLix()
            ' Set the FileDialog to point to the default input data directory 
            Dim inputFolder As String = App.AppGlobals.Settings.inputDialogPath
            ' The dialog opens in the last remembered input folder and lists only polyline items.
            fd.SetPath(inputFolder)
            fd.Filter = AddressOf CheckLayFile
            fd.ShowDialog()
            Dim fileItem As GeoCore.GeoFileItem = fd.GeoFileItem
            ' A Nothing item, as when no item was chosen, leaves the combo and the settings
            ' untouched.
            If fileItem Is Nothing Then Exit Sub
            layerName = fileItem.FullFeatureName
            'Remember this folder
            If fileItem.FileType = GeoCore.GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
            End If
            ' The chosen layer is appended even if it is already listed, so picking the same layer
            ' twice lists it twice. Selecting the new last item changes cmbLay.Text, which raises
            ' cmbLay_TextChanged and refreshes the field combos.
            Me.cmbLay.Items.Add(layerName)
            Dim idx As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = idx
            'Redo check and enable finish
            LayerCompleted()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '---------------------------------------------- 
    '   Out result layer path 
    '---------------------------------------------- 
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output path is offered only after a facilities layer is set; otherwise a message
            ' is shown and nothing changes.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim layerName As String
            ' Customized CYVOVO File dialog
            Dim fd As New GeoCore.Tools.ValbeLix()
            ' Set the FileDialog to point to the default output data directory 
            Dim inputFolder As String = App.AppGlobals.Settings.outputDialogPath
            fd.SetPath(inputFolder)
            fd.Filter = AddressOf CheckOutFile
            ' When Save yields Nothing, layerName is set to empty further down.
            Dim fileItem As GeoCore.GeoFileItem = fd.Save()
            If fileItem Is Nothing = False Then
                ' MapInfo outputs are named by their feature name, and other formats by the file
                ' name with its directory remembered.
                If fileItem.FileType = GeoCore.GeoFileType.MapInfo Then
                    layerName = fileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    layerName = fileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
                End If

                Dim nam As String = layerName
                ' A path that IsValidPath accepts must also pass IsLayerFileValid, or it is
                ' reported and cleared; a path that IsValidPath rejects is kept unchanged.
                If App.PathValidator.IsValidPath(nam, App.StringTable.Lookup(1586)) = True Then
                    Dim isFeature As Boolean = App.LayerService.IsLayerFileValid(layerName)
                    If isFeature = False Then
                        Dim msg As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If
            ' BuildResultPath is applied even to an empty name. Assigning txtResult.Text raises
            ' txtResult_TextChanged, which already calls LayerCompleted, so the explicit call
            ' below repeats the check.
            Dim outName As String = App.LayerService.BuildResultPath(layerName)
            txtResult.Text = outName
            'Redo check and enable finish
            LayerCompleted()

        Catch ex As Exception
            ' On any failure the output box is emptied, and because LayerCompleted requires a
            ' non-empty output, Finish stays disabled.
            Dim msg As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    '------------------------------ 
    'Run allocation on network 
    '------------------------------ 
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' The local named app hides the App namespace inside this method, since Visual Basic names
        ' are case-insensitive, so every other App reference here is written as Global.App.
        Dim app As AlneRix.CYVOVOOutRun
        app = New AlneRix.CYVOVOOutRun(True, Global.App.StringTable.Lookup(23134))
        Dim network As String = txtInputNetwork.Text
        Dim inputLayer As String = cmbLay.Text
        Dim refLayer As String = cmbRefLay.Text
        Dim outputName As String = txtResult.Text
        Dim linkOutputName As String = txtLinkResult.Text
        Dim d As Double
        ' A non-numeric or empty tolerance is not treated as an error: d falls back to
        ' 1000000000.0. LayerCompleted does not check this box.
        If IsNumeric(txtTolerance.Text) Then
            d = Convert.ToDouble(txtTolerance.Text)
        Else
            d = 1000000000.0
        End If
        Dim centersLinkField As String = cmbCentersLink.Text
        Dim facilitiesTypeField As String = cmbFacType.Text
        Dim destinationLinkIDField As String = cmbDestinationLinkField.Text
        ' Finish is enabled only after LayerCompleted has parsed these two boxes, the count as a
        ' Short of at least 1 and the snapping tolerance as a number above 0, and any later edit
        ' re-runs that check.
        Dim numFac As Integer = Convert.ToInt16(Trim(txtNumFac.Text))
        Dim snapping As Double = Convert.ToDouble(Trim(txtSnapTol.Text))
        ' The barrier layer and its direction are passed as text, so an empty barrier combo passes
        ' empty strings.
        Dim rc As Integer = app.AllocateBasedOnNetwork(network, inputLayer, refLayer, linkOutputName, outputName, numFac, _
                                                       snapping, cmbBarrier.Text, cmbBarrierDirection.Text, centersLinkField, _
                                                       facilitiesTypeField, destinationLinkIDField, d)
        ' A return code of 0 counts as success and stores the output path; any other code clears
        ' the stored result path. In both cases the label text comes from the string table.
        If rc = 0 Then
            Global.App.ResultStore.SaveResultPath(outputName)
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = Global.App.StringTable.Lookup(19852)
        Else
            Global.App.ResultStore.ResultPath = ""
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = Global.App.StringTable.Lookup(45502)
        End If

        ' The result dialog is placed at the wizard's top-left corner and owned by the wizard's
        ' owner. ShowDialog blocks, so the wizard is closed and disposed only after the dialog is
        ' dismissed.
        Global.App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        Global.App.AppContext.MainForms.ResultDialog.Left = Me.Left
        Global.App.AppContext.MainForms.ResultDialog.Top = Me.Top
        Global.App.AppContext.MainForms.ResultDialog.Owner = Owner
        Global.App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Changing the facilities layer, whether typed or selected, refills the two field combos from
    ''' that layer before validating again.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        PopulateCenters()
        LayerCompleted()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        LayerCompleted()
    End Sub

    '---------------------------------------------- 
    '   Out link result layer path 
    '---------------------------------------------- 
    Private Sub cmdOutLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutLink.Click
        Try
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim layerName As String
            ' Customized CYVOVO File dialog
            Dim fd As New GeoCore.Tools.ValbeLix()
            ' Set the FileDialog to point to the default output data directory 
            Dim inputFolder As String = App.AppGlobals.Settings.outputDialogPath
            fd.SetPath(inputFolder)
            fd.Filter = AddressOf CheckOutFile
            Dim fileItem As GeoCore.GeoFileItem = fd.Save()
            If fileItem Is Nothing = False Then
                If fileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' For a geodatabase, the link output is built as file name, separator, layer name,
                    ' while the result output above uses FullFeatureName.
                    layerName = fileItem.FullFileName & App.AppGlobals.LayerSign & fileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    ' Any other type, MapInfo included, is named by its file name, and its
                    ' directory is remembered.
                    layerName = fileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
                End If

                Dim nam As String = layerName
                If App.PathValidator.IsValidPath(nam, App.StringTable.Lookup(1586)) = True Then
                    Dim isFeature As Boolean = App.LayerService.IsLayerFileValid(layerName)
                    If isFeature = False Then
                        Dim msg As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If
            ' Unlike txtResult, txtLinkResult has no TextChanged handler here, so the explicit
            ' LayerCompleted call below is the only re-check after the link output changes.
            Dim outName As String = App.LayerService.BuildResultPath(layerName)
            txtLinkResult.Text = outName
            'Redo check and enable finish
            LayerCompleted()

        Catch ex As Exception
            Dim msg As MsgBoxResult = MsgBox(ex.Message)
            txtLinkResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: network, facilities layer, output, reference layer, optional
    ''' barrier, snapping tolerance and facility count. The first failure sets labMessage, disables
    ''' Finish and exits, so only one message shows at a time. When all pass, the message is cleared
    ''' and Finish is enabled. The link output, the tolerance and the field combos are not checked
    ''' here.
    ''' </summary>
    Private Sub LayerCompleted()
        If Trim(Me.txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = "Select a valid network dataset"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim inputText As String
        inputText = cmbLay.Text
        If Trim(inputText).Length = 0 Then
            labMessage.Text = "Select a valid facilities layer"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The facilities text must name an existing layer according to IsValidPath, so a typed
        ' name is checked just like a picked one.
        If App.PathValidator.IsValidPath(inputText, App.StringTable.Lookup(1586)) = False Then
            labMessage.Text = "Facilities layer does not exist"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim resText As String = Me.txtResult.Text
        If Trim(resText).Length = 0 Then
            labMessage.Text = "You need to specify a valid output layername"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim refLayer As String
        refLayer = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = "Select a valid Reference layer"
            cmdFinish.Enabled = False
            Exit Sub
        ElseIf Not App.PathValidator.IsValidPath(refLayer, App.StringTable.Lookup(1586)) Then
            labMessage.Text = "Reference layer does not exist"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The barrier is optional: an empty combo skips this check, while any text in it must be a
        ' valid path.
        If cmbBarrier.Text <> "" Then
            If App.PathValidator.IsValidPath(cmbBarrier.Text, App.StringTable.Lookup(1586)) = False Then
                labMessage.Text = "Barrier layer does not exist"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        Dim snap As Double
        ' Whitespace is trimmed before parsing. For example 0.5 passes, while 0, -2 or letters all
        ' produce the same message.
        If IsNumeric(Trim(txtSnapTol.Text)) Then
            snap = Convert.ToDouble(Trim(txtSnapTol.Text))
            If snap <= 0 Then
                labMessage.Text = "Snapping tolerance must be a positive number"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "Snapping tolerance must be a positive number"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim num As Integer
        Dim num16 As Short
        ' Short.TryParse caps the count at 32767, matching the Convert.ToInt16 in cmdFinish_Click.
        ' A value of 40000 fails to parse and 0 fails the range check, and both show the same
        ' message.
        If Short.TryParse(Trim(txtNumFac.Text), num16) Then
            num = num16
            If num <= 0 Then
                labMessage.Text = "You need to have at least one facility allocated"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "You need to have at least one facility allocated"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub


    '-------------------------------------------------------- 
    '   Select the reference links layer 
    '-------------------------------------------------------- 
    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        ' Same flow as cmdInputLayer_Click, but the pick goes into cmbRefLay; the selection change
        ' raises cmbRefLay_TextChanged, which refills the destination link field combo.
        Try
            Dim layerName As String
            ' Customized CYVOVO File dialog
            Dim fd As New GeoCore.Tools.ValbeLix()
            ' Set the FileDialog to point to the default input data directory 
            Dim inputFolder As String = App.AppGlobals.Settings.inputDialogPath
            fd.SetPath(inputFolder)
            fd.Filter = AddressOf CheckRefLayFile
            fd.ShowDialog()
            Dim fileItem As GeoCore.GeoFileItem = fd.GeoFileItem
            If fileItem Is Nothing Then Exit Sub
            layerName = fileItem.FullFeatureName
            'Remember this folder
            If fileItem.FileType = GeoCore.GeoFileType.MapInfo Then
                App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
            End If
            Me.cmbRefLay.Items.Add(layerName)
            Dim idx As Integer = Me.cmbRefLay.Items.Count - 1
            Me.cmbRefLay.SelectedIndex = idx
            'Redo check and enable the finish
            LayerCompleted()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        ' The destination link fields are reloaded before validation so that they match the new
        ' reference layer.
        PopulateRefLink()
        LayerCompleted()
    End Sub


#End Region

#Region "Key Press/TextChanged Event Routines"

    ''' <summary>
    ''' Shared by the tolerance and snapping boxes. Setting e.Handled to True drops the keystroke,
    ''' so the result of FilterKeyChar decides which characters reach the box.
    ''' </summary>
    Private Sub KeyPress_TestDouble(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress, txtSnapTol.KeyPress
        Dim tb As TextBox
        tb = DirectCast(sender, TextBox)
        Dim keychar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(tb, keychar, False)
    End Sub
    Private Sub DoubleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged, txtSnapTol.TextChanged
        LayerCompleted()
    End Sub

#End Region

#Region "PopulateCenters"

    ''' <summary>
    ''' Both cmbCentersLink and cmbFacType are cleared and then given the same field list from the
    ''' layer named in cmbLay. An empty layer name or a Nothing list leaves both combos empty, so
    ''' fields from a previous layer do not remain.
    ''' </summary>
    Private Sub PopulateCenters()
        Me.cmbCentersLink.Items.Clear()
        Me.cmbFacType.Items.Clear()
        Dim FullFeatureName As String = Me.cmbLay.Text
        If FullFeatureName.Length = 0 Then Exit Sub
        Dim fields As List(Of String) = App.FieldService.GetFieldNamesList(FullFeatureName, ";", False)
        If fields Is Nothing Then Exit Sub
        For Each field As String In fields
            Dim itm As Integer = Me.cmbCentersLink.Items.Add(field)
            itm = Me.cmbFacType.Items.Add(field)
        Next
    End Sub

    Private Sub cmbCentersLink_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCentersLink.TextChanged
        LayerCompleted()
    End Sub

#End Region

#Region "PopulateRefLink"

    ''' <summary>
    ''' Same as PopulateCenters for the reference layer, but it fills only cmbDestinationLinkField.
    ''' </summary>
    Private Sub PopulateRefLink()
        Me.cmbDestinationLinkField.Items.Clear()
        Dim FullFeatureName As String = Me.cmbRefLay.Text
        If FullFeatureName.Length = 0 Then Exit Sub
        Dim fields As List(Of String) = App.FieldService.GetFieldNamesList(FullFeatureName, ";", False)
        If fields Is Nothing Then Exit Sub
        For Each field As String In fields
            Me.cmbDestinationLinkField.Items.Add(field)
        Next
    End Sub

#End Region

    Private Sub cmbDestinationLinkField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDestinationLinkField.TextChanged
        LayerCompleted()
    End Sub

    ''' <summary>
    ''' Only characters that FilterIntegerKeyChar accepts are typed into the count box; pasted text
    ''' is still checked by Short.TryParse in LayerCompleted.
    ''' </summary>
    Private Sub txtNumFac_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFac.KeyPress
        Dim tb As TextBox
        tb = DirectCast(sender, TextBox)
        Dim keychar As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterIntegerKeyChar(tb, keychar)
    End Sub

    Private Sub txtNumFac_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumFac.TextChanged
        LayerCompleted()
    End Sub

    ''' <summary>
    ''' Uses a standard OpenFileDialog rather than the GeoCore dialog, because the network is an
    ''' .mdb file and not a layer; CheckFileExists means only an existing file is returned.
    ''' </summary>
    Private Sub cmdInputNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim FullFeatureName As String
            ' Set the FileDialog to point to the default input data directory 
            Dim inputFolder As String = App.AppGlobals.Settings.inputDialogPath
            Dim my_filter As String = "VelriVan network (*.mdb)|*.mdb"
            Dim myOpenFileDialogA As New OpenFileDialog()

            myOpenFileDialogA.Filter = my_filter
            myOpenFileDialogA.DefaultExt = ".mdb"
            myOpenFileDialogA.CheckPathExists = True
            myOpenFileDialogA.CheckFileExists = True
            myOpenFileDialogA.InitialDirectory = inputFolder
            myOpenFileDialogA.FilterIndex = 0
            myOpenFileDialogA.Title = "Select Networks Dataset"

            If (myOpenFileDialogA.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                FullFeatureName = myOpenFileDialogA.FileName
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(myOpenFileDialogA.FileName)
            Else
                ' Cancelling clears any network chosen earlier, which disables Finish.
                FullFeatureName = String.Empty
            End If
            txtInputNetwork.Text = FullFeatureName

            ' txtInputNetwork has no TextChanged handler here, so this call is what validates the
            ' inputs again after a pick.
            LayerCompleted()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    '---------------------------------------------- 
    '   Select barrier  
    '---------------------------------------------- 
    Private Sub cmdSelectBarrier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectBarrier.Click
        ' Barriers can be picked only once a network is chosen; otherwise a message is shown and
        ' nothing changes.
        If txtInputNetwork.Text = String.Empty Then
            Dim msg As MsgBoxResult = MsgBox(App.StringTable.Lookup(80912), , App.StringTable.Lookup(10131))
        Else
            Try
                Dim layerName As String
                ' Customized CYVOVO File dialog
                Dim fd As New GeoCore.Tools.ValbeLix()
                ' Set the FileDialog to point to the default input data directory 
                Dim inputFolder As String = App.AppGlobals.Settings.inputDialogPath
                fd.SetPath(inputFolder)
                ' Inline filter that offers only point items, the same geometry that barrierLay
                ' uses for the startup list.
                fd.Filter = Function(item) item.GeoItem.GeoType = GeoCore.GeoType.Point
                fd.ShowDialog()
                Dim fileItem As GeoCore.GeoFileItem = fd.GeoFileItem
                If fileItem Is Nothing Then Exit Sub
                layerName = fileItem.FullFeatureName
                'Remember this folder
                If fileItem.FileType = GeoCore.GeoFileType.MapInfo Then
                    App.AppGlobals.Settings.inputDialogPath = fileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileItem.FullFileName)
                End If
                Me.cmbBarrier.Items.Add(layerName)
                Dim idx As Integer = Me.cmbBarrier.Items.Count - 1
                ' Selecting the item also raises cmbBarrier_TextChanged, which fills the direction
                ' combo and validates, so the two calls below repeat that work.
                Me.cmbBarrier.SelectedIndex = idx
                'Populate the barrier direction field
                '---------------------------------------------------------------------------------
                App.ComboBoxHelper.FillDirectionsField(Me.cmbBarrierDirection, Me.cmbBarrier.Text, App.StringTable.Lookup(59400))
                'Redo check and enable finish
                LayerCompleted()

            Catch ex As Exception
                Dim msg As MsgBoxResult = MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the direction choices, then validates the barrier path with the other settings.
    ''' </summary>
    Private Sub cmbBarrier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBarrier.TextChanged
        App.ComboBoxHelper.FillDirectionsField(Me.cmbBarrierDirection, Me.cmbBarrier.Text, App.StringTable.Lookup(59400))
        LayerCompleted()
    End Sub

End Class
