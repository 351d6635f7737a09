' A wizard form that collects an input layer and an output location, runs a convex hull through
' AlneRix.CYVOVOOutRun, and reports the outcome in the shared result dialog. The constructor loads
' the help page and fills the layer list from LayerService. The input comes from the combo box or
' from a ValbeLix browse. The output comes from a ValbeLix save that is validated and passed
' through LayerService.BuildResultPath into txtResult. Each edit of either field reruns
' CheckEnableFinishButton, the only place that enables cmdFinish. The dialog start folders are
' kept in AppGlobals.Settings between uses.
Imports App

Public Class ConvexHullWizard

    Private currentHelpPath As String
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers; they match the four types accepted by
    ''' IncludeInputGeoTypes, so change both together.
    ''' </summary>
    Private geoTypes As Generic.List(Of GeoCore.GeoType)

    Public Sub New()
        currentHelpPath = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

        InitializeComponent()

        Dim helpContent As String = _
          StringTable.Lookup(26263) & currentHelpPath & StringTable.Lookup(49769)
        ' Navigation must come after InitializeComponent, because helpBrowser only exists once
        ' that call has run.
        helpBrowser.Navigate(helpContent)

        geoTypes = New Generic.List(Of GeoCore.GeoType)
        geoTypes.Add(GeoCore.GeoType.Polygon)
        geoTypes.Add(GeoCore.GeoType.Polyline)
        geoTypes.Add(GeoCore.GeoType.Point)
        geoTypes.Add(GeoCore.GeoType.Multipoint)

        Me.labMessage.Text = ""

        FillLayerCombobox()
    End Sub

    Private Sub FillLayerCombobox()

        Dim layerCollection = New Collection
        Try
            ' The returned Collection is 1-based, hence the loop from 1 to Count. A Nothing or
            ' empty result leaves the combo empty. An exception shows its message, and items added
            ' before it stay in the list.
            layerCollection = LayerService.LoadLayers(geoTypes)

            If Not layerCollection Is Nothing Then
                If layerCollection.Count > 0 Then
                    Dim i As Integer
                    For i = 1 To layerCollection.Count
                        cmbLay.Items.Add(layerCollection.Item(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layerName As String
            Dim geoItem As GeoCore.GeoFileItem

            Dim valbeLix As New GeoCore.Tools.ValbeLix
            Dim path As String
            path = AppGlobals.Settings.inputDialogPath
            valbeLix.SetPath(path)

            'Adding a filter for GeoTypes to ValbeLix
            valbeLix.Filter = AddressOf IncludeInputGeoTypes
            Dim inputLayerFileDialogResult = valbeLix.ShowDialog()
            geoItem = valbeLix.GeoFileItem
            ' Nothing here means no item was chosen, so the combo and the stored path are left
            ' unchanged.
            If geoItem Is Nothing Then Exit Sub

            layerName = geoItem.FullFeatureName

            ' memo the path
            If geoItem.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoItem.FullFileName)
            End If

            Dim addIndex As Integer
            ' The name is appended even if it is already listed, so duplicates can appear. The new
            ' item is always last, so Count - 1 selects it.
            addIndex = cmbLay.Items.Add(layerName)

            Dim indexNumber As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = indexNumber

            CheckEnableFinishButton()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    'Filters the GeoFileItems in the FileDialog to the desired GeoTypes
    Private Function IncludeInputGeoTypes(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or _
               item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or _
               item.GeoItem.GeoType = GeoCore.GeoType.Point Or _
               item.GeoItem.GeoType = GeoCore.GeoType.Multipoint
    End Function

    'Filters the GeoFileItems in the FileDialog to the desired GeoTypes
    Private Function IncludeOutputGeoTypes(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Output candidates are filtered by storage format, not by geometry type as the input
        ' filter does.
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
               item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' body
            If Me.cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fcName As String, goodname As Boolean, okFlag As Boolean
            Dim valbeLix As New GeoCore.Tools.ValbeLix
            Dim path As String
            path = AppGlobals.Settings.outputDialogPath
            valbeLix.SetPath(path)

            valbeLix.Filter = AddressOf IncludeOutputGeoTypes
            Dim gcItem As GeoCore.GeoFileItem = valbeLix.Save()

            If Not gcItem Is Nothing Then
                ' Inside a FileGDB the feature name identifies the output. Otherwise the file path
                ' itself does.
                If gcItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    fcName = gcItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = gcItem.FullFileName
                Else
                    fcName = gcItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(gcItem.FullFileName)
                End If

                okFlag = PathValidator.IsValidPath(fcName, StringTable.Lookup(1586))
                If okFlag Then
                    goodname = LayerService.IsLayerFileValid(fcName)
                    ' A name that LayerService rejects is reported and then blanked.
                    If goodname = False Then
                        Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & fcName)
                        fcName = String.Empty
                    End If
                End If

            Else
                fcName = String.Empty
            End If

            ' A cancelled or rejected choice still reaches BuildResultPath with an empty name.
            ' Setting txtResult raises TextChanged, which rechecks the Finish button.
            Dim complName As String = LayerService.BuildResultPath(fcName)
            txtResult.Text = complName

            CheckEnableFinishButton()

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the box on any error leaves Finish disabled.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim etGisWrapperOut As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        ' body
        Dim strInput As String = Me.cmbLay.Text
        Dim strOutput As String = txtResult.Text

        ' A return value of 0 counts as success; any other value is treated as failure.
        Dim ret As Integer = etGisWrapperOut.ConvexHull(strInput, strOutput)

        If ret = 0 Then
            ' On success the output path is saved for later use; on failure ResultPath is cleared
            ' so no stale path remains.
            ResultStore.SaveResultPath(strOutput)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' Manual positioning is needed for Left and Top to take effect. It places the result
        ' dialog over the wizard with the same owner.
        AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual ' use StartPosition from this point
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()

        ' ShowDialog blocks, so the wizard closes only after the result dialog is dismissed.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbInputTab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckEnableFinishButton()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckEnableFinishButton()
    End Sub

    ''' <summary>
    ''' The checks run in order: blank input, then input rejected by PathValidator, then blank
    ''' output. The first failure shows its message and disables Finish. The output is only checked
    ''' for being blank here, because cmdResult_Click already validated it.
    ''' </summary>
    Private Sub CheckEnableFinishButton()
        Dim inputLayer As String = cmbLay.Text

        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim tablenameHasDot As String = StringTable.Lookup(1586)

        Dim inputIsValid As Boolean = PathValidator.IsValidPath(inputLayer, tablenameHasDot)
        If inputIsValid = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outputLayer As String = txtResult.Text
        If Trim(outputLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

End Class
