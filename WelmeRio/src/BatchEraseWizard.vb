''' <summary>
''' Collects the inputs for a batch erase run and hands them to BatchErase: a list of polyline or
''' polygon layers in lst2, one polygon erase layer in cmbLay, an output folder in txtResult, a
''' prefix and a force flag. Both lists are preloaded from layers App.LayerService already knows,
''' and the browse buttons add more through ValbeLix dialogs, storing the last input and output
''' folders in the shared settings. Edits to the list, the combo and the output box run
''' checkControls, the code here that enables cmdFinish, so Finish becomes clickable once all three
''' inputs pass its checks.
''' </summary>
Public Class BatchEraseWizard

    ''' <summary>
    ''' Help page path, built from the workspace directory when the form is created.
    ''' </summary>
    Private uriRuta As String = App.AppContext.Workspace.Info.DirectoryPath & "\TorvaRiaWin\BatcherASE.htm"

    ''' <summary>
    ''' Geometry types passed to LoadLayers to preload lst2, the layers to erase.
    ''' </summary>
    Private typesLayer As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Polygon only; passed to LoadLayers to preload cmbLay with candidate erase layers.
    ''' </summary>
    Private selectLayerType As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Holds the name App.LayerService.getLayerName returns for the combo's path, refreshed when
    ''' checkControls gets past the erase-layer checks; empty until then.
    ''' </summary>
    Private myClipLayer As String

    ''' <summary>
    ''' Shows the help page, builds the two type lists and fills both controls; the type lists must
    ''' exist before the load calls, which pass them to LoadLayers.
    ''' </summary>
    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim rutaDoc As String = "file:///" & uriRuta & ""
        Me.helpBrowser.Navigate(rutaDoc)

        typesLayer = New List(Of GeoCore.GeoType)
        typesLayer.Add(GeoCore.GeoType.Polyline)
        typesLayer.Add(GeoCore.GeoType.Polygon)
        typesLayer.Add(GeoCore.GeoType.Polygon)
        typesLayer.Add(GeoCore.GeoType.Polygon)

        selectLayerType = New List(Of GeoCore.GeoType)
        selectLayerType.Add(GeoCore.GeoType.Polygon)

        Me.labMessage.Text = ""

        myClipLayer = String.Empty

        loadTypeLayersClip()

        loadTypeLayerSpill()


    End Sub

    ''' <summary>
    ''' Copies each entry of the collection LoadLayers returns for typesLayer into lst2; Collection
    ''' is 1-based, so the loop runs from 1 to Count.
    ''' </summary>
    Private Sub loadTypeLayersClip()
        'cargar la lista con los tipos soportados
        Dim listTypes As Collection = New Collection
        ' Any failure while loading is shown in a message box and leaves the list without
        ' preloaded layers.
        Try
            listTypes = App.LayerService.LoadLayers(typesLayer)
            If Not listTypes Is Nothing Then
                If listTypes.Count > 0 Then
                    For i As Integer = 1 To listTypes.Count
                        Me.lst2.Items.Add(listTypes(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same as loadTypeLayersClip but fills cmbLay with the polygon layers only.
    ''' </summary>
    Private Sub loadTypeLayerSpill()
        'cargar el combo con los tipos soportados
        Dim listTypes As Collection = New Collection
        ' Any failure while loading is shown in a message box and leaves the combo without
        ' preloaded layers.
        Try
            listTypes = App.LayerService.LoadLayers(selectLayerType)
            If Not listTypes Is Nothing Then
                If listTypes.Count > 0 Then
                    For i As Integer = 1 To listTypes.Count
                        Me.cmbLay.Items.Add(listTypes(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Picks one polygon layer as the erase layer, appends its full feature name to cmbLay and
    ''' selects it, so the combo text read by checkControls and cmdFinish becomes that layer.
    ''' </summary>
    Private Sub cmdClipLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClipLayer.Click

        Try

            Dim fileDialog As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim p As String = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(p)

            fileDialog.Filter = AddressOf FilterLayers2
            Dim resPath As DialogResult = fileDialog.ShowDialog

            Dim geofile As GeoCore.GeoFileItem = fileDialog.GeoFileItem
            ' With no item picked, neither the combo nor the stored input path changes.
            If geofile Is Nothing Then

                Exit Sub
            End If

            Dim zipLayer As String = geofile.FullFeatureName

            ' For a FileGDB item the stored start path is the item's own full file name; for other
            ' items it is the parent directory, e.g. C:\data\roads.shp stores C:\data.
            If geofile.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geofile.FullFileName

            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geofile.FullFileName)
            End If
            ' Selecting the last index picks the entry just added; the explicit checkControls call
            ' still runs if the combo text did not change.
            Me.cmbLay.Items.Add(zipLayer)
            Dim cont As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = cont
            checkControls()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    '******************************************************************
    'filtro para le dialogo de disco para layer de lineas, poligonos vectoriales
    '******************************************************************

    Private Function FilterLayers(ByVal item As GeoCore.Tools.FileItem) As Boolean

        ' Accepts items whose geometry is polyline or polygon, the same kinds preloaded into lst2.
        Dim res As Boolean = item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or
                             item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or
                             item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or
                             item.GeoItem.GeoType = GeoCore.GeoType.Polygon

        Return res

    End Function

    '******************************************************************
    'filtro para crear la nueva capa de salida
    '******************************************************************

    Private Function Filterzippath(ByVal item As GeoCore.Tools.FileItem) As Boolean

        ' Only folders pass, so the output dialog returns a destination directory, not a layer.
        Dim res As Boolean = item.GeoItem.FileType = GeoCore.GeoFileType.Folder

        Return res

    End Function

    ''' <summary>
    ''' Asks for an output folder once an erase layer is set; a folder that does not exist clears
    ''' txtResult and stops.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try

            ' An empty erase layer stops here with a resource message before any dialog opens.
            If Me.cmbLay.Text = String.Empty Then

                Dim res As MsgBoxResult = MsgBox(My.Resources.ETExceptionsMessages.BuffMsg, MsgBoxStyle.OkOnly, My.Resources.ETExceptionsMessages.BuffMsgCaption)

                Exit Sub
            End If

            Dim fZip As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix

            Dim p As String = App.AppGlobals.Settings.outputDialogPath
            fZip.SetPath(p)
            fZip.Text = "copy save"
            fZip.Filter = AddressOf Filterzippath
            Dim SaveLayer As GeoCore.GeoFileItem = fZip.SaveToWorkplace

            Dim FinalZip As String

            ' When the dialog returns nothing, FinalZip is empty, so txtResult is cleared and
            ' checkControls leaves Finish disabled.
            If Not SaveLayer Is Nothing Then
                FinalZip = SaveLayer.FullFileName
                ' The stored output path is the parent of the chosen folder, e.g. C:\out\run1
                ' stores C:\out, so the next dialog opens one level above it.
                App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(SaveLayer.FullFileName)

                Dim exist As Boolean = System.IO.Directory.Exists(FinalZip)
                If Not exist Then
                    Dim res As MsgBoxResult = MsgBox(My.Resources.ETExceptionsMessages.pathNoChooseText & FinalZip, MsgBoxStyle.OkOnly)
                    txtResult.Text = String.Empty

                    Exit Sub
                End If

            Else

                FinalZip = String.Empty

            End If

            txtResult.Text = Trim(FinalZip)
            checkControls()
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            txtResult.Text = String.Empty
        End Try
 
    End Sub

    ''' <summary>
    ''' Checks the extension license, then runs BatchErase with the current inputs and reports the
    ''' outcome in the shared result dialog.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, My.Resources.ETToolName)

        Dim eraseLayerPath As String = Me.cmbLay.Text

        Dim outPath As String = Me.txtResult.Text

        Dim prefix As String = String.Empty

        ' Without the license the result dialog reports it, and the form closes and disposes
        ' without running anything.
        If Not App.InputValidator.checkExtensionLicense Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.TorvaRiaWinErrorMessages.noExtension
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim rbat As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
            Me.Close()
            Me.Dispose()

            Exit Sub

        End If

        Dim listLayers2Erase As String = String.Empty

        Dim i As Integer

        ' Joins the lst2 entries in display order, each followed by a semicolon, e.g. a and b give
        ' a;b; with a trailing separator, so the order set by cmd3 and cmd4 is the order passed.
        For i = 0 To lst2.Items.Count - 1

            listLayers2Erase = listLayers2Erase & lst2.Items(i).ToString() & ";"

        Next

        Dim prefix2 As String = Me.txtPrefix.Text

        Dim force As Boolean = Me.chkForce.Checked

        Dim res As Integer = outRun.BatchErase(listLayers2Erase, eraseLayerPath, outPath, prefix2, force)

        ' A return of 0 counts as success; any other value clears App.ResultStore.ResultPath and
        ' shows the batch-erase message instead.
        If res = 0 Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.TorvaRiaWinMessages.ETPROCESS_SUCCESSFUL

        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ET_BatchErase_Msg

        End If
        ' The result dialog opens at this form's top-left corner with the same owner; the form
        ' closes only after that modal dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim rbat2 As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'cerrar formulario
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typed edits and selections both change the text, so either one revalidates the inputs.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkControls()

    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkControls()
    End Sub

    ''' <summary>
    ''' Checks the layers to erase, then the erase layer, then the output path, stopping at the
    ''' first failure with its message and Finish disabled; only when all pass is the message
    ''' cleared and Finish enabled.
    ''' </summary>
    Private Sub checkControls()

        Dim layerPath As String
        If lst2.Items.Count = 0 Then
            Me.labMessage.Text = "please, choose layers to neat"
            Me.cmdFinish.Enabled = False
            Exit Sub
        Else
            Dim i As Integer
            Dim erasePath As String

            ' Each list entry must pass IsValidPath; the first that fails is named in the message.
            For i = 0 To lst2.Items.Count - 1
                erasePath = lst2.Items(i).ToString
                If Not App.PathValidator.IsValidPath(erasePath, "") Then
                    Me.labMessage.Text = "Layer not supported: " & erasePath
                    Me.cmdFinish.Enabled = False
                    Exit Sub
                End If
            Next

        End If

        layerPath = Me.cmbLay.Text

        If Trim(layerPath).Length = 0 Then
            Me.labMessage.Text = "please, choose one layer to clip"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not App.PathValidator.IsValidPath(layerPath, "") Then
            Me.labMessage.Text = "the layer is not an ESRI File gdb layer"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' getLayerName is reached only after the erase path passed IsValidPath.
        myClipLayer = App.LayerService.getLayerName(layerPath)

        Dim outpath As String

        outpath = Me.txtResult.Text

        ' Only a non-blank output is required here; the existence of a picked folder is checked in
        ' cmdResult_Click.
        If Trim(outpath).Length = 0 Then
            Me.labMessage.Text = "please, choose a output layer"
            Me.cmdFinish.Enabled = False
            Exit Sub
        Else
            Me.labMessage.Text = ""
            Me.cmdFinish.Enabled = True
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Adds every layer picked in a multi-select dialog to lst2, then stores the input path from
    ''' the dialog's current item.
    ''' </summary>
    Private Sub cmdLayersToClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLayersToClip.Click
        Try

            Dim f As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim p As String = App.AppGlobals.Settings.inputDialogPath

            f.SetPath(p)

            f.Filter = AddressOf FilterLayers
            f.MultiSelect = True
            Dim resPath As DialogResult = f.ShowDialog
            Dim zipPath As String
            Dim contSelect As Integer = f.SelectedItems.Count()

            ' The current item is read before the count check; the stored path below is taken from
            ' it, not from each selected item.
            Dim geofile As GeoCore.GeoFileItem = f.GeoFileItem

            If contSelect < 1 Then

                Exit Sub

            End If

            Dim i As Integer

            For i = 0 To f.SelectedItems.Count() - 1

                zipPath = f.SelectedItems(i).FullFeatureName

                ' A selection whose feature name equals the current combo text is not added, so
                ' the erase layer stays out of the list.
                If zipPath <> Me.cmbLay.Text Then

                    Me.lst2.Items.Add(zipPath)

                End If


            Next

            Dim myRute As String

            myRute = geofile.FullFileName

            ' Same rule as in cmdClipLayer_Click: a FileGDB item stores its own path, other items
            ' their parent directory.
            If geofile.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geofile.FullFileName

            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geofile.FullFileName)
            End If

            checkControls()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Polygon only, matching selectLayerType, so the erase layer picked on disk has the same type
    ''' as the preloaded ones.
    ''' </summary>
    Private Function FilterLayers2(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Dim res As Boolean = item.GeoItem.GeoType = GeoCore.GeoType.Polygon

        Return res

    End Function

    ''' <summary>
    ''' With items and a selection the remove and move buttons are enabled; with items but none
    ''' selected they are disabled.
    ''' </summary>
    Private Sub lst2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged

        If Me.lst2.Items.Count > 0 Then

            If Me.lst2.SelectedItems.Count > 0 Then

                Me.cmd1.Enabled = True
                Me.cmd3.Enabled = True
                Me.cmd4.Enabled = True

            Else

                Me.cmd1.Enabled = False
                Me.cmd3.Enabled = False
                Me.cmd4.Enabled = False

            End If

        Else

            Me.cmd1.Enabled = False

        End If

        checkControls()

    End Sub

    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        ' Walks from the last index down so each RemoveAt leaves the indexes still to visit
        ' unchanged; with 0 and 2 selected, removing 2 first keeps 0 in place.
        For i As Integer = Me.lst2.Items.Count - 1 To 0 Step -1

            If Me.lst2.GetSelected(i) Then
                Me.lst2.Items.RemoveAt(i)
            End If

        Next

        'actualizar botones
        checkControls()
    End Sub

    Private Sub cmd3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd3.Click
        ' Index 0 cannot move up and -1 means no selection, so both fail this test. Moving index
        ' 3: remove at 3, insert at 2, reselect 2, which raises SelectedIndexChanged and rechecks
        ' the controls.
        If Me.lst2.SelectedIndex > 0 Then
            Dim it As String = Me.lst2.SelectedItem.ToString
            Dim index As Integer = Me.lst2.SelectedIndex
            Me.lst2.Items.RemoveAt(index)
            Me.lst2.Items.Insert(index - 1, it)
            Me.lst2.SelectedIndex = index - 1
        End If

    End Sub

    Private Sub cmd4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd4.Click
        ' Moving down is allowed only when an item is selected (not -1) and it is not already last,
        ' so index + 1 stays within the list.
        If Me.lst2.SelectedIndex >= 0 And Me.lst2.SelectedIndex < Me.lst2.Items.Count - 1 Then
            ' With four items and index 1 selected, the item is removed, reinserted at 2 and
            ' selected again at 2.
            Dim it As String = Me.lst2.SelectedItem.ToString
            Dim index As Integer = Me.lst2.SelectedIndex
            Me.lst2.Items.RemoveAt(index)
            Me.lst2.Items.Insert(index + 1, it)
            Me.lst2.SelectedIndex = index + 1
        End If

    End Sub
End Class
