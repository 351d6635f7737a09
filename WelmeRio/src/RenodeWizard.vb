''' <summary>
''' A Windows form that gathers one polyline input layer plus two output paths, a point result and a
''' link result, then runs RenodePolylines on them and reports the outcome in the shared
''' ResultDialog. Three pickers feed the form: a layer picker that adds to cmbLay, and two save
''' pickers that fill txtResult and txtLinkResult. Each picker, and every text change in those three
''' controls, goes through UpdateInputWidgets, which enables Finish only when all inputs pass. The
''' input and output picker folders are kept in App.AppGlobals.Settings, so later pickers open where
''' the last one left off.
''' </summary>
Public Class RenodeWizard

    Dim RenodeOutLayerName As String
    ''' <summary>
    ''' Passed to LoadLayers to choose which layers fill cmbLay. The constructor adds only Polyline,
    ''' so it must be filled before UpdateLayersCmbBox runs.
    ''' </summary>
    Dim enabledTypes As List(Of GeoCore.GeoType)


    Public Sub New()

        ' Temporary point output, kept in the workspace folder.
        Me.RenodeOutLayerName = App.AppContext.Workspace.Info.DirectoryPath & "\TempRenodePoint.shp"

        InitializeComponent()
        Dim helpFileName As String
        helpFileName = "file:///" & App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(103386)
        Me.helpBrowser.Navigate(helpFileName)
        Me.enabledTypes = New List(Of GeoCore.GeoType)
        Me.enabledTypes.Add(GeoCore.GeoType.Polyline)
        Me.labMessage.Text = ""
        Call Me.UpdateLayersCmbBox()


    End Sub

    ''' <summary>
    ''' Picks an existing layer through a picker filtered to polylines, adds its full feature name
    ''' to cmbLay and selects it. Cancelling leaves geoFileItem Nothing and changes nothing. Picking
    ''' a layer already in the list adds a second entry.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim myValbeLix As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            myValbeLix.SetPath(path)
            myValbeLix.Filter = AddressOf Me.FilterLayerFunction
            myValbeLix.ShowDialog()
            Dim geoFileItem As GeoCore.GeoFileItem = myValbeLix.GeoFileItem
            If Not (geoFileItem Is Nothing) Then

                Dim openedLayerFullName As String = geoFileItem.FullFeatureName
                ' A FileGDB is itself the container, so its own path is remembered. For other
                ' types only the parent folder is kept.
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                Me.cmbLay.Items.Add(openedLayerFullName)
                Dim lastIndex As Integer = Me.cmbLay.Items.Count - 1
                Me.cmbLay.SelectedIndex = lastIndex
                ' Called explicitly so Finish and the message are refreshed whatever events the
                ' selection change raised.
                Call Me.UpdateInputWidgets()

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Function FilterLayerFunction(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Example: a polygon layer returns False and is hidden from the input picker.
        Return fileItem.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    Private Function FilterOutLayerFunction(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        ' Output targets are limited to file geodatabases and shapefiles.
        Return fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function


    ''' <summary>
    ''' Chooses the point output path. A layer must be entered first, or a message is shown and
    ''' nothing else happens. The chosen path is checked and then stored in txtResult through
    ''' BuildResultPath.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try

            If Me.cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), _
                    MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim myValbeLix As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            myValbeLix.SetPath(path)
            myValbeLix.Filter = AddressOf Me.FilterOutLayerFunction
            Dim geoFileItem As GeoCore.GeoFileItem = myValbeLix.Save
            Dim layerName As String
            Dim fileExist As Boolean
            Dim overwrite As Boolean


            If Not (geoFileItem Is Nothing) Then
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase output is named as the geodatabase path, a looked-up
                    ' separator, then the layer name inside it.
                    layerName = geoFileItem.FullFileName + App.StringTable.Lookup(5310) + geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    layerName = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If


                Dim s As String = layerName
                Dim pathArg As String = App.StringTable.Lookup(1586)
                ' Only when this check passes is IsLayerFileValid consulted. If that returns
                ' False, a message is shown and the name is cleared. A path that fails this check
                ' is passed on unchanged.
                overwrite = App.PathValidator.IsValidPath(s, pathArg)

                If overwrite Then
                    fileExist = App.LayerService.IsLayerFileValid(layerName)
                    If Not fileExist Then
                        Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If

            Else
                ' A cancelled save dialog also goes to BuildResultPath, as an empty name.
                layerName = String.Empty
            End If

            Dim ns As String = App.LayerService.BuildResultPath(layerName)

            Me.txtResult.Text = ns

            Call Me.UpdateInputWidgets()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' On any error the point path is cleared, which through TextChanged disables Finish
            ' again.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the renode. The input layer is checked once more here, because Finish can be reached
    ''' with text that CheckLayerSelection rejects. On failure, msg becomes the dialog text and the
    ''' form closes without running. On success, it runs and reports.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim etgwoutRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim parentLayerName As String = Me.cmbLay.Text
        Dim pointLayer As String = Me.txtResult.Text

        Dim msg As String = ""
        ' The empty string is the third argument. Only the returned flag and msg are used.
        Dim ok As Boolean = App.InputValidator.CheckLayerSelection(parentLayerName, msg, "")
        If Not ok Then

            App.AppContext.MainForms.ResultDialog.labRes.Text = msg
            ' Manual placement at the wizard's Left and Top, with the wizard's owner as owner,
            ' opens the dialog where the wizard stood.
            App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            ' Dispose follows Close, so this form instance cannot be shown again. Exit Sub stops
            ' any use of its controls.
            Me.Dispose()
            Exit Sub
        End If
        ' The link output path is read only here and goes straight to RenodePolylines.
        Dim nodeLayerName As String = Me.txtLinkResult.Text
        ' A return of zero counts as success. Only the point layer path is stored as the result,
        ' never the link layer.
        Dim nodesCount As Integer = etgwoutRun.RenodePolylines(parentLayerName, pointLayer, nodeLayerName)
        If nodesCount = 0 Then
            App.ResultStore.SaveResultPath(pointLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)

        Else
            ' Any nonzero return empties ResultPath, so no earlier result path is kept.
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub


    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        Call Me.UpdateInputWidgets()
    End Sub

    ''' <summary>
    ''' One handler serves both output text boxes, so editing either path revalidates the form.
    ''' </summary>
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged, txtLinkResult.TextChanged
        Call Me.UpdateInputWidgets()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input layer present, input path valid, point path present, link
    ''' path present. The first failure sets its own message, disables Finish and stops. Example: a
    ''' valid layer and point path with a blank link path show the link-path message. Trim makes
    ''' whitespace-only text count as empty.
    ''' </summary>
    Private Sub UpdateInputWidgets()
        Dim mapStr As String
        Dim resStr As String


        mapStr = Me.cmbLay.Text


        If Trim(mapStr).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim ok As Boolean
        Dim pathStr As String = mapStr
        Dim pathArg As String = App.StringTable.Lookup(1586)
        ' The input layer text is checked with the same IsValidPath call and argument used for
        ' output paths.
        ok = App.PathValidator.IsValidPath(pathStr, pathArg)
        If Not ok Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        resStr = Me.txtResult.Text

        If Trim(resStr).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim resLinkStr As String = Me.txtLinkResult.Text


        If Trim(resLinkStr).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(103321)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Only when all four checks pass are the message cleared and Finish enabled.
        Me.labMessage.Text = ""

        Me.cmdFinish.Enabled = True
    End Sub


    ''' <summary>
    ''' Fills cmbLay from LoadLayers using enabledTypes. A Nothing or empty result adds nothing. An
    ''' exception is shown in a message box, and items added before it stay.
    ''' </summary>
    Private Sub UpdateLayersCmbBox()
        Dim lcol As New Collection
        Try

            lcol = App.LayerService.LoadLayers(Me.enabledTypes)
            If Not (lcol Is Nothing) Then

                If lcol.Count > 0 Then
                    Dim col As Integer = lcol.Count
                    ' The VB Collection is 1-based, so indexes run from 1 to Count inclusive.
                    For i As Integer = 1 To col

                        Me.cmbLay.Items.Add(lcol.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Chooses the link output path with the same steps as cmdResult_Click, but writes to
    ''' txtLinkResult. Changes to either picker's path or validation rules need the same change in
    ''' the other.
    ''' </summary>
    Private Sub cmdOutLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutLink.Click


        Try

            If Me.cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), _
                    MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim myValbeLix As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            myValbeLix.SetPath(path)
            myValbeLix.Filter = AddressOf Me.FilterOutLayerFunction
            Dim geoFileItem As GeoCore.GeoFileItem = myValbeLix.Save
            Dim layerName As String
            Dim fileExist As Boolean
            Dim overwrite As Boolean


            If Not (geoFileItem Is Nothing) Then
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    layerName = geoFileItem.FullFileName + App.StringTable.Lookup(5310) + geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    layerName = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If


                Dim s As String = layerName
                Dim pathArg As String = App.StringTable.Lookup(1586)
                overwrite = App.PathValidator.IsValidPath(s, pathArg)

                If overwrite Then
                    fileExist = App.LayerService.IsLayerFileValid(layerName)
                    If Not fileExist Then
                        Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If

            Else
                ' A cancelled dialog gives an empty name, which is passed to BuildResultPath.
                layerName = String.Empty
            End If

            Dim ns As String = App.LayerService.BuildResultPath(layerName)

            Me.txtLinkResult.Text = ns

            Call Me.UpdateInputWidgets()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' On error the link path is cleared, which disables Finish through the shared
            ' TextChanged handler.
            Me.txtLinkResult.Text = String.Empty
        End Try

    End Sub
End Class
