' Collects the inputs for a network traverse (a network file, an end-node point layer, an optional
' barrier point layer, a tolerance, a direction and an output target), then passes them to
' CYVOVOOutRun.SDNTraverseNetwork and reports the outcome in the shared result dialog. The
' constructor fills both layer combos from LayerService. Every edit to a watched control re-runs
' checkWizard, which enables Finish only when all of its checks pass. The browse handlers save the
' last folder used in App.AppGlobals.Settings, so the next dialog opens there. The end-node and
' barrier browse buttons do nothing but warn until a network file is entered.
Imports AlneRix

Public Class TraverseNetworkWizard
    Private g_helpPath As String
    ''' <summary>
    ''' Geometry filters passed to LayerService.LoadLayers: this one fills cmbLay, the next fills
    ''' cmbBarrier, and each holds just Point.
    ''' </summary>
    Private g_geometryTypeInputNetwork As List(Of GeoCore.GeoType)
    Private g_geometryTypeArc As List(Of GeoCore.GeoType)
    Public Sub New()

        g_helpPath = App.AppContext.Workspace.Info.DirectoryPath & "\help.html"

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This has to come after InitializeComponent, which creates helpBrowser; the #sfcTraverse
        ' fragment jumps to that section of the help page.
        Dim url = "file://" & g_helpPath & "#sfcTraverse"
        helpBrowser.Navigate(url)

        ' Both the end-nodes list and the barrier list accept only point layers (the engine reads points).
        g_geometryTypeInputNetwork = New List(Of GeoCore.GeoType)
        g_geometryTypeInputNetwork.Add(GeoCore.GeoType.Point)
        g_geometryTypeArc = New List(Of GeoCore.GeoType)
        g_geometryTypeArc.Add(GeoCore.GeoType.Point)

        ' Left blank here; checkWizard writes it once a watched control changes.
        labMessage.Text = ""

        ' Load failures are shown in a message box in both init routines, and either combo may
        ' simply start empty.
        initControl()
        initControlNetwork()

    End Sub
    ''' <summary>
    ''' Opens the GeoCore dialog limited to point features and appends the chosen feature's full
    ''' name to cmbLay as the end-node layer.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        If (txtInputNetwork.Text = String.Empty) Then
            Dim mbRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
        Else
            Try
                Dim geoFileDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
                Dim defaultDialogPath As String = App.AppGlobals.Settings.inputDialogPath
                geoFileDialog.SetPath(defaultDialogPath)

                geoFileDialog.Filter = AddressOf validateFileTypeArcLayer
                geoFileDialog.ShowDialog()

                Dim fi As GeoCore.GeoFileItem = geoFileDialog.GeoFileItem
                ' A cancelled dialog yields Nothing, so the combo and the saved path stay as they
                ' were.
                If fi Is Nothing Then Return
                Dim ds = fi.FullFeatureName

                ' For a shapefile the full file name itself is stored as the next starting path;
                ' for other formats its directory is stored.
                If (fi.FileType = GeoCore.GeoFileType.Shapefile) Then
                    App.AppGlobals.Settings.inputDialogPath = fi.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fi.FullFileName)
                End If


                ' Items are appended without a lookup, so picking the same layer twice lists it
                ' twice; selecting the new last index changes the combo text, which also raises
                ' TextChanged.
                Dim idx = cmbLay.Items.Add(ds)
                Dim dsIndex = cmbLay.Items.Count - 1
                cmbLay.SelectedIndex = dsIndex

                checkWizard()
            Catch ex As Exception
                Dim mbRes As MsgBoxResult = MsgBox(ex.Message,, Nothing)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Point-only filter, used by both the end-node and the barrier browse dialogs.
    ''' </summary>
    Private Function validateFileTypeArcLayer(fi As GeoCore.Tools.FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function
    ''' <summary>
    ''' Output filter: accepts shapefile or file-geodatabase targets whatever their geometry.
    ''' </summary>
    Private Function validateFileTypeArc(fi As GeoCore.Tools.FileItem) As Boolean
        Return (fi.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or fi.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)
    End Function
    ''' <summary>
    ''' Asks for an output target once the network and end-node inputs are filled, checks it, and
    ''' puts the path built by LayerService into txtResult.
    ''' </summary>
    Private Sub btnResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If (txtInputNetwork.Text = String.Empty Or cmbLay.Text = String.Empty) Then
                Dim mbRes As MsgBoxResult = MsgBox("Warning: Cannot specify output result if input data are missing", MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
            Else
                Dim strOutFile As String
                Dim geoFileDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
                Dim defaultDialogPath As String = App.AppGlobals.Settings.outputDialogPath
                geoFileDialog.SetPath(defaultDialogPath)

                geoFileDialog.Filter = AddressOf validateFileTypeArc
                Dim gfi As GeoCore.GeoFileItem = geoFileDialog.Save()
                If (Not gfi Is Nothing) Then
                    ' Example: FullFileName "D:\work\out.gdb" with LayerName "trace" gives
                    ' "D:\work\out.gdb" & LayerSign & "trace", and the .gdb path itself becomes
                    ' the next starting path.
                    If (gfi.FileType = GeoCore.GeoFileType.FileGDB) Then
                        ' A geodatabase output is addressed as "file\layer". Other formats use the
                        ' file name alone.
                        strOutFile = gfi.FullFileName & App.AppGlobals.LayerSign & gfi.LayerName
                        App.AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                    Else
                        strOutFile = gfi.FullFileName
                        App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(gfi.FullFileName)
                    End If

                    ' When IsValidPath accepts the target, IsLayerFileValid must also accept it;
                    ' otherwise the message is shown with the path and the target is dropped.
                    Dim exist As Boolean = App.PathValidator.IsValidPath(strOutFile, App.StringTable.Lookup(1586))
                    If exist Then
                        Dim ovwr As Boolean = App.LayerService.IsLayerFileValid(strOutFile)
                        If Not ovwr Then
                            Dim mbRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & strOutFile,, Nothing)
                            strOutFile = String.Empty
                        End If
                    End If
                Else
                    strOutFile = String.Empty
                End If
                ' A cancelled or rejected target still reaches BuildResultPath as an empty string;
                ' checkWizard never reads txtResult, so this box does not gate Finish.
                Dim resFullPath As String = App.LayerService.BuildResultPath(strOutFile)
                txtResult.Text = resFullPath
                checkWizard()
            End If
        Catch ex As Exception
            Dim mbRes As MsgBoxResult = MsgBox(ex.Message)
            ' Any exception leaves the output box empty.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' Runs the traverse synchronously with the current control values, shows the result
        ' dialog, then closes and disposes the wizard.
        Dim myAlneRix As New CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim etLayer As String = cmbLay.Text
        Dim etNetwork As String = txtInputNetwork.Text
        Dim etResult As String = txtResult.Text
        Dim etTolerance As Double = 0.0
        ' Example: " 2.5 " gives 2.5, while "abc" keeps 0.0; checkWizard normally blocks
        ' non-numeric text before Finish is enabled.
        If (IsNumeric(Trim(txtTolerance.Text))) Then
            etTolerance = CDbl(Trim(txtTolerance.Text))
        End If

        Dim strDir As String
        ' Any state other than opUpstream checked sends "DOWNSTREAM".
        If (opUpstream.Checked) Then
            strDir = "UPSTREAM"
        Else
            strDir = "DOWNSTREAM"
        End If
        ' An empty barrier text is passed unchanged. A return of 0 counts as success; any other
        ' code clears App.ResultStore.ResultPath and shows the failure text.
        Dim codeErr As Integer = myAlneRix.SDNTraverseNetwork(etNetwork, etLayer, etResult, etTolerance, strDir, cmbBarrier.Text)
        If (codeErr = 0) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The result dialog opens at the wizard's top-left corner and takes the wizard's owner;
        ' ShowDialog blocks, so the wizard closes only after the dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Closes without running anything.
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' One handler for both combos, so editing either end-node or barrier text re-validates.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged, cmbBarrier.TextChanged
        checkWizard()
    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        checkWizard()
    End Sub
    ''' <summary>
    ''' Runs the checks in a fixed order: network text, end-node text, end-node path, numeric
    ''' tolerance, then barrier path. The first failure writes its message, disables Finish and
    ''' stops. Only a full pass clears the message and enables Finish. The network file's existence
    ''' is not checked here.
    ''' </summary>
    Private Sub checkWizard()
        If (Trim(txtInputNetwork.Text).Length = 0) Then
            labMessage.Text = "ERROR: input network not selected."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim lay As String = cmbLay.Text
        If (Trim(lay).Length = 0) Then
            labMessage.Text = "ERROR: endnodes layer not selected."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim exist As Boolean = App.PathValidator.IsValidPath(lay, App.StringTable.Lookup(1586))
        If (Not exist) Then
            labMessage.Text = "ERROR: endnodes layer not exist."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' IsNumeric("") is False, so an empty tolerance box blocks Finish even though cmdFinish
        ' would fall back to 0.0.
        If (Not IsNumeric(Trim(txtTolerance.Text))) Then
            labMessage.Text = "ERROR: Tolerance is not a number"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim notExistBa As Boolean = False
        ' The barrier is optional: empty text skips the check, but any non-empty text must pass
        ' IsValidPath.
        If (cmbBarrier.Text <> "") Then
            Dim ba As String = cmbBarrier.Text
            notExistBa = Not App.PathValidator.IsValidPath(ba, App.StringTable.Lookup(1586))
        End If
        If (notExistBa) Then
            labMessage.Text = "ERROR: barrier layer not exist."
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
    ''' <summary>
    ''' Fills cmbLay with point layers from LoadLayers; a Nothing or empty result leaves the combo
    ''' empty.
    ''' </summary>
    Private Sub initControl()
        Dim coll As New Collection
        Try
            coll = App.LayerService.LoadLayers(g_geometryTypeInputNetwork)

            If (Not coll Is Nothing) Then
                If coll.Count > 0 Then
                    ' Collection indexes start at 1, hence 1 To Count.
                    For y = 1 To coll.Count
                        Dim idx = cmbLay.Items.Add(coll(y))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same loading as initControl, but the list goes into cmbBarrier.
    ''' </summary>
    Private Sub initControlNetwork()
        Dim coll As New Collection
        Try
            coll = App.LayerService.LoadLayers(g_geometryTypeArc)
            If (Not coll Is Nothing) Then
                If coll.Count > 0 Then
                    For y = 1 To coll.Count
                        Dim idx = cmbBarrier.Items.Add(coll(y))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the network .mdb with a standard open dialog; the file must exist, and its folder
    ''' becomes the next input starting path.
    ''' </summary>
    Private Sub cmdInputNetwork_Click_1(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim tmpFile As String
            Dim defaultDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            ' Only network files (*.mdb, as the network builders write them) can be chosen as the network.
            Dim openFileDialog1 As New OpenFileDialog With {
                .Filter = "Network (*.mdb)|*.mdb",
                .DefaultExt = ".mdb",
                .CheckPathExists = True,
                .CheckFileExists = True,
                .InitialDirectory = defaultDialogPath,
                .FilterIndex = 0,
                .Title = "Select file"
            }
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                tmpFile = openFileDialog1.FileName
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(openFileDialog1.FileName)
            Else
                tmpFile = String.Empty
            End If
            ' Cancelling writes an empty string, and the resulting TextChanged makes checkWizard
            ' disable Finish.
            txtInputNetwork.Text = tmpFile
        Catch ex As Exception
            MsgBox(ex.Message,, Nothing)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged
        checkWizard()
    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim senderTextBox As TextBox = CType(sender, TextBox)
        Dim ch = e.KeyChar
        ' Handled is set to whatever FilterKeyChar returns; True drops the keystroke before it
        ' reaches the box.
        e.Handled = App.NativeMethods.FilterKeyChar(senderTextBox, ch, False)
    End Sub

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click, with the same point filter and saved path, but the chosen
    ''' feature goes into cmbBarrier.
    ''' </summary>
    Private Sub cmdSelectBarrier_Click(sender As Object, e As EventArgs) Handles cmdSelectBarrier.Click
        If (txtInputNetwork.Text = String.Empty) Then
            MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
        Else
            Try
                Dim geoFileDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
                Dim defaultDialogPath As String = App.AppGlobals.Settings.inputDialogPath
                geoFileDialog.SetPath(defaultDialogPath)

                geoFileDialog.Filter = AddressOf validateFileTypeArcLayer
                geoFileDialog.ShowDialog()

                Dim fi As GeoCore.GeoFileItem = geoFileDialog.GeoFileItem
                If fi Is Nothing Then Return
                Dim ds = fi.FullFeatureName

                If (fi.FileType = GeoCore.GeoFileType.Shapefile) Then
                    App.AppGlobals.Settings.inputDialogPath = fi.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fi.FullFileName)
                End If


                cmbBarrier.Items.Add(ds)
                Dim dsIndex = cmbBarrier.Items.Count - 1
                cmbBarrier.SelectedIndex = dsIndex

                ' cmbBarrier's TextChanged already rechecked; the call repeats it.
                checkWizard()
            Catch ex As Exception
                MsgBox(ex.Message,, Nothing)
            End Try
        End If
    End Sub
End Class
