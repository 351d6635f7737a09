' Collects the inputs for a closest-facility run on a form and hands them to
' CYVOVOOutRun.ClosestFacilities. The constructor points the help browser at a local page and
' fills the origin, destination and barrier combo boxes from LayerService, using a list of point
' geometry types for each. Click handlers let the user pick a network file, point layers through
' the ValbeLix dialog, and an output location. Each picker writes the last folder back to
' AppGlobals.Settings so the next dialog opens there. Every relevant text change goes through
' updateNextButton, which enables Finish only after all checks pass. Finish shows the shared
' result dialog and then disposes the form.
Imports App

Public Class ClosestFacilityWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up string; despite its name, it is used only as the
    ''' base of the help page address built in the constructor.
    ''' </summary>
    Dim _VersionDate As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry type lists passed to LayerService.LoadLayers to choose which layers fill each combo
    ''' box; the constructor sets each one to Point only.
    ''' </summary>
    Dim locLayers As List(Of GeoCore.GeoType)
    Dim geolocLayers As List(Of GeoCore.GeoType)
    Dim geoBarrLayers As List(Of GeoCore.GeoType)



    ''' <summary>
    ''' InitializeComponent must run before any control is touched, and the three type lists must be
    ''' built before the update...ByMap calls read them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim htmlpath As String = "file:///" + _VersionDate + StringTable.Lookup(82576)
        Me.helpBrowser.Navigate(htmlpath)

        'Origin layers (points)
        locLayers = New List(Of GeoCore.GeoType)
        locLayers.Add(GeoCore.GeoType.Point)
        'Destination layers
        geolocLayers = New List(Of GeoCore.GeoType)
        geolocLayers.Add(GeoCore.GeoType.Point)
        'Barrier layers
        geoBarrLayers = New List(Of GeoCore.GeoType)
        geoBarrLayers.Add(GeoCore.GeoType.Point)
        labMessage.Text = ""
        ' Adding items to a combo box does not select one, so its text stays empty until the user
        ' picks or types a layer, and Finish is not enabled by loading alone.
        updateOriginLayerByMap()
        updateDestinationLayerByMap()
        updateBarrierLayerByMap()
    End Sub

    ''' <summary>
    ''' Needs a network first. The dialog offers only point layers; a cancelled dialog leaves
    ''' GeoFileItem as Nothing and nothing changes. Picking the same layer twice appends a second,
    ''' identical entry.
    ''' </summary>
    Private Sub cmdOriginLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOriginLayer.Click
        'Get access to the LayerManagment
        If txtInputNetwork.Text = String.Empty Then
            Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If

        Try
            Dim ClassType As String
            Dim filedia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim dlgPathString As String = AppGlobals.Settings.inputDialogPath

            filedia.SetPath(dlgPathString)
            filedia.Filter = AddressOf Filter_EtPointLayer
            filedia.ShowDialog()
            Dim etgeoitem As GeoCore.GeoFileItem = filedia.GeoFileItem

            If etgeoitem Is Nothing Then
                Exit Sub
            End If
            ClassType = etgeoitem.FullFeatureName

            'Save last Input Directory
            If etgeoitem.FileType = GeoCore.GeoFileType.FileGDB Then
                ' A file geodatabase keeps its full name as the next start path, while any other
                ' file keeps only its folder: for example, C:\data\pts.shp is stored as C:\data.
                AppGlobals.Settings.inputDialogPath = etgeoitem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(etgeoitem.FullFileName)
            End If

            Dim pos As Integer

            pos = Me.cmbOriginLay.Items.Add(ClassType)
            ' Selecting the last index picks the entry just appended, which also raises
            ' TextChanged and reruns validation.
            pos = Me.cmbOriginLay.Items.Count - 1
            Me.cmbOriginLay.SelectedIndex = pos
            updateNextButton()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Filter delegate shared by the origin, destination and barrier dialogs; an item is offered
    ''' only when its GeoType is Point.
    ''' </summary>
    Private Function Filter_EtPointLayer(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoCore.GeoType.Point)

    End Function


    ''' <summary>
    ''' Filter for the save dialog; it accepts items whose FileType is FileGDB.
    ''' </summary>
    Private Function Filter_Output(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
                fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)

    End Function

    ''' <summary>
    ''' Selects the result layer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        'Get access to the LayerManagment
        Try

            ' The output can only be chosen after the network, origin and destination are all set;
            ' otherwise a message is shown and nothing changes.
            If (Me.txtInputNetwork.Text = String.Empty Or _
               Me.cmbOriginLay.Text = String.Empty Or _
               Me.cmbDestinationLay.Text = String.Empty) Then

                MsgBox(StringTable.Lookup(82064), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))


                Exit Sub
            End If

            Dim ClassType As String
            Dim exist As Boolean

            Dim filedia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim dlgPathString As String = AppGlobals.Settings.outputDialogPath

            filedia.SetPath(dlgPathString)
            filedia.Filter = AddressOf Filter_Output
            ' Save returns Nothing when the user cancels; the Else branch then clears the result
            ' path, so Finish becomes disabled.
            Dim etgeoitem As GeoCore.GeoFileItem = filedia.Save()

            If Not etgeoitem Is Nothing Then
                If etgeoitem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Inside a file geodatabase, the result path is the geodatabase name, a
                    ' looked-up separator and the layer name; for other types, it is the file name
                    ' alone.
                    ClassType = etgeoitem.FullFileName + StringTable.Lookup(5310) + etgeoitem.LayerName
                    AppGlobals.Settings.outputDialogPath = etgeoitem.FullFileName
                Else
                    ClassType = etgeoitem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(etgeoitem.FullFileName)
                End If

                ' A path that PathValidator accepts must also pass LayerService.IsLayerFileValid.
                ' If it fails, the user is told, and the empty path leaves Finish disabled.
                exist = CBool(PathValidator.IsValidPath(ClassType, StringTable.Lookup(1586)))
                If exist Then
                    Dim ans As Boolean
                    ans = LayerService.IsLayerFileValid(ClassType)
                    If Not ans Then
                        MsgBox(StringTable.Lookup(45431) + ClassType)
                        ClassType = String.Empty
                    End If
                End If

            Else
                ClassType = String.Empty
            End If

            ' BuildResultPath also receives the empty string on cancel or failure, and
            ' updateNextButton then judges whatever text it returns.
            txtResult.Text = LayerService.BuildResultPath(ClassType)
            updateNextButton()
        Catch ex As Exception
            ' After any error the result box is cleared, so Finish cannot be enabled with a
            ' half-set output.
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the closest facility analysis.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' Reads the form as it stands. Tolerance stays 0 and facilities stay 1 when their text is
        ' not numeric; updateNextButton normally keeps Finish disabled in that case anyway.
        Dim outRun As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim originlayer As String = Me.cmbOriginLay.Text
        Dim destinationLayer As String = Me.cmbDestinationLay.Text
        Dim inputNetwork As String = txtInputNetwork.Text
        Dim resultLayer As String = Me.txtResult.Text

        Dim tol As Double
        Dim facilities As Integer = 1
        If IsNumeric(Trim(Me.txtTolerance.Text)) Then
            tol = CSng(Trim(Me.txtTolerance.Text))
        End If
        If IsNumeric(Trim(Me.txtFacilities.Text)) Then
            facilities = CInt(Trim(Me.txtFacilities.Text))
        End If

        ' Straight-line output is chosen when the opStraight option is checked.
        Dim bLinesOnly As Boolean = Me.opStraight.Checked

        ' The cut-off is not checked by updateNextButton, so non-numeric or empty text falls back
        ' to 1E+09 here; for example, "  250 " is trimmed and gives 250.
        Dim dCutoff As Double = 1E+09
        If IsNumeric(Trim(Me.txtCutOff.Text)) Then
            dCutoff = CDbl(Trim(Me.txtCutOff.Text))
        End If

        Dim nCount As Integer


        ' Barrier and barrier direction are passed as plain text, even when empty, along with the
        ' facility/customer option flag. The returned count decides the message that follows.
        nCount = outRun.ClosestFacilities(inputNetwork, originlayer, destinationLayer,
                                      resultLayer, tol, facilities, opFacilityCustomer.Checked,
                                      cmbBarrier.Text, cmbBarrierDirection.Text, bLinesOnly, dCutoff)
        ' A count of zero shows one looked-up message. Any other count first resets
        ' ResultStore.ResultPath and then shows another message.
        If nCount = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The shared result dialog is placed at this form's top-left corner and given the same
        ' owner. ShowDialog blocks until it is closed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim dialogResult As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

        ' The wizard is closed and disposed after one run, so it cannot be reused; a new instance
        ' must be created.
        Me.Close()
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Closes without running anything; values chosen so far are lost, but saved dialog folders
    ''' remain in AppGlobals.Settings.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbOriginLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOriginLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing in the combo box and selecting from it both change its text, so either one
    ''' revalidates.
    ''' </summary>
    Private Sub cmbOriginLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOriginLay.TextChanged
        updateNextButton()

    End Sub

    ''' <summary>
    ''' Updates enabling for Finished Button  Check all enabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateNextButton()
        ' Checks run in a fixed order: network, origin, destination, result, optional barrier,
        ' tolerance, facilities. The first failure shows its message, disables Finish and returns,
        ' so only one problem is reported at a time.
        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(80636)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Layer
        Dim ls As String = cmbOriginLay.Text
        If Trim(ls).Length = 0 Then
            labMessage.Text = StringTable.Lookup(82139)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The origin must pass PathValidator with the same looked-up second argument used for the
        ' destination, the barrier and the result check in cmdResult_Click.
        If Not PathValidator.IsValidPath(ls, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(82198)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Layer
        ls = cmbDestinationLay.Text
        If Trim(ls).Length = 0 Then
            labMessage.Text = StringTable.Lookup(82259)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(ls, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(47584)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        If Trim(txtResult.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(82328)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The barrier is optional: empty text skips its check entirely.
        If Not cmbBarrier.Text = "" Then
            If Not PathValidator.IsValidPath(cmbBarrier.Text, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(80681)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If
        ' Tolerance and facilities must be numeric here because cmdFinish only parses them and
        ' falls back to defaults.
        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            labMessage.Text = StringTable.Lookup(82371)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not IsNumeric(Trim(txtFacilities.Text)) Then
            labMessage.Text = StringTable.Lookup(82408)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim dFacilities As Double = CDbl(txtFacilities.Text)
        ' Range checks come before CInt so that huge values cannot overflow. Examples: "2.4" gives
        ' 2, which is accepted; "0.4" rounds to 0 and is rejected; "-1" and "3000000000" are
        ' rejected by the range tests.
        If dFacilities < 0 OrElse dFacilities > Integer.MaxValue OrElse Not CInt(dFacilities) > 0 Then
            labMessage.Text = StringTable.Lookup(82487)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Everything is ok now to press finished
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' updates content of layer combobox by available layers (locLayers)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateOriginLayerByMap()
        ' LoadLayers returns a 1-based Collection, hence the loop from 1 to Count. Nothing, an
        ' empty result or any exception leaves the combo box unchanged, so the constructor still
        ' finishes.
        Dim LayerCol As Collection = New Collection
        Try
            LayerCol = LayerService.LoadLayers(locLayers)
            If LayerCol Is Nothing Then Exit Sub
            If LayerCol.Count <= 0 Then Exit Sub
            For i As Integer = 1 To LayerCol.Count
                Me.cmbOriginLay.Items.Add(LayerCol(i))
            Next

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' updates content of layer combobox by available layers (geolocLayers)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDestinationLayerByMap()
        ' Same pattern as the origin list, filling the destination combo box from geolocLayers.
        Dim LayerCol As Collection = New Collection
        Try
            LayerCol = LayerService.LoadLayers(geolocLayers)
            If LayerCol Is Nothing Then Exit Sub
            If LayerCol.Count <= 0 Then Exit Sub
            For i As Integer = 1 To LayerCol.Count
                Me.cmbDestinationLay.Items.Add(LayerCol(i))
            Next

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' updates content of layer combobox by available layers (geoBarrLayers)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateBarrierLayerByMap()
        ' Same pattern again, filling the barrier combo box from geoBarrLayers; the direction list
        ' is not filled here.
        Dim LayerCol As Collection = New Collection
        Try
            LayerCol = LayerService.LoadLayers(geoBarrLayers)
            If LayerCol Is Nothing Then Exit Sub
            If LayerCol.Count <= 0 Then Exit Sub
            For i As Integer = 1 To LayerCol.Count
                Me.cmbBarrier.Items.Add(LayerCol(i))
            Next

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Offers network config, mdb and gdb files through a standard OpenFileDialog. Confirming saves
    ''' the folder for later dialogs; cancelling clears the network.
    ''' </summary>
    Private Sub cmdInputNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim strFCName As String
            Dim strPath As String = AppGlobals.Settings.inputDialogPath
            Dim openFileDialog1 As New OpenFileDialog
            openFileDialog1.Filter = "Network Config (*.config.xml)|*.config.xml|Envi Database Mdb (*.mdb)|*.mdb|Network gdb (*.gdb)|*.gdb"
            openFileDialog1.DefaultExt = "config.xml"
            openFileDialog1.CheckPathExists = True
            openFileDialog1.CheckFileExists = True
            openFileDialog1.InitialDirectory = strPath
            openFileDialog1.FilterIndex = 0
            openFileDialog1.Title = "Connect to Etdb"
            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                strFCName = openFileDialog1.FileName

                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(openFileDialog1.FileName)
            Else
                strFCName = String.Empty
            End If

            ' Setting the text raises txtInputNetwork_TextChanged, which reruns validation; an
            ' empty network disables Finish.
            Me.txtInputNetwork.Text = strFCName
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInputNetwork.TextChanged
        updateNextButton()
    End Sub

    ''' <summary>
    ''' One handler serves both the tolerance and facilities boxes, since both are validated by
    ''' updateNextButton.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTolerance.TextChanged, _
        txtFacilities.TextChanged
        updateNextButton()

    End Sub

    'When pressing return, let control handle event and mark event as handled
    Private Sub tol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        txtTolerance.KeyPress, txtCutOff.KeyPress, txtFacilities.KeyPress

        ' The cast holds because only the three TextBox controls are wired to this handler. The
        ' key is swallowed when FilterKeyChar returns True.
        Dim crtl As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim eProp As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(crtl, eProp, False)


    End Sub

    ''' <summary>
    ''' Handles Destination
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdDestinationLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDestinationLayer.Click
        'Get access to the LayerManagment
        If txtInputNetwork.Text = String.Empty Then
            ' Same flow as the origin picker, but the chosen point layer goes into the destination
            ' combo box.
            Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If

        Try
            Dim ClassType As String
            Dim filedia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim dlgPathString As String = AppGlobals.Settings.inputDialogPath

            filedia.SetPath(dlgPathString)
            filedia.Filter = AddressOf Filter_EtPointLayer
            filedia.ShowDialog()
            Dim etgeoitem As GeoCore.GeoFileItem = filedia.GeoFileItem

            If etgeoitem Is Nothing Then
                Exit Sub
            End If
            ClassType = etgeoitem.FullFeatureName

            'Save last Input Directory
            If etgeoitem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = etgeoitem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(etgeoitem.FullFileName)
            End If

            Dim pos As Integer

            pos = Me.cmbDestinationLay.Items.Add(ClassType)
            pos = Me.cmbDestinationLay.Items.Count - 1
            Me.cmbDestinationLay.SelectedIndex = pos
            updateNextButton()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the origin picker, for the barrier combo box. After selecting, the direction
    ''' list is refilled for the chosen barrier layer.
    ''' </summary>
    Private Sub cmdSelectBarrier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectBarrier.Click
        'Get access to the LayerManagment
        If txtInputNetwork.Text = String.Empty Then
            Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
            Exit Sub
        End If

        Try
            Dim ClassType As String
            Dim filedia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim dlgPathString As String = AppGlobals.Settings.inputDialogPath

            filedia.SetPath(dlgPathString)
            filedia.Filter = AddressOf Filter_EtPointLayer
            filedia.ShowDialog()
            Dim etgeoitem As GeoCore.GeoFileItem = filedia.GeoFileItem

            If etgeoitem Is Nothing Then
                Exit Sub
            End If
            ClassType = etgeoitem.FullFeatureName

            'Save last Input Directory
            If etgeoitem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = etgeoitem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(etgeoitem.FullFileName)
            End If


            Me.cmbBarrier.Items.Add(ClassType)
            Dim pos = Me.cmbBarrier.Items.Count - 1
            ' Selecting the new entry changes the barrier text, which raises
            ' cmbBarrier_TextChanged and rebuilds the direction list for that layer.
            Me.cmbBarrier.SelectedIndex = pos

            'update Direction list box
            ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))
            updateNextButton()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    'Fills the direction list box with available field names of layer
    Private Sub cmbBarrier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBarrier.TextChanged
        ' The direction choices depend on the barrier layer. They are rebuilt, and the settings
        ' rechecked, on every text change, including typing.
        ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, StringTable.Lookup(59400))
        updateNextButton()
    End Sub
End Class
