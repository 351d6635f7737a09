' A Windows Forms dialog that gathers a polygon input layer, an output location and a numeric
' tolerance, then passes all three to the FillPolygonHoles call and reports the outcome in the
' shared result dialog. The input comes either from layers preloaded by loadDefaults or from a
' browse dialog filtered to polygons. The output comes from a save dialog limited to shapefile or
' file geodatabase items. Every change to the input, output or tolerance runs checkData, which
' enables Finish only when the inputs pass its checks. The last-used browse locations are kept in
' application settings.
Imports AlneRix
Public Class FillPolygonHolesWizard

    ''' <summary>
    ''' Built from the workspace directory plus a looked-up suffix, and used once, when the
    ''' constructor assembles the help page address.
    ''' </summary>
    Dim helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Dim SupportedGeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        InitializeComponent()

        Dim htmlStr As String = App.StringTable.Lookup(26263) & helpPath & App.StringTable.Lookup(99832)
        helpBrowser.Navigate(htmlStr)

        ' This list holds only the polygon type, and it is the list that loadDefaults hands to
        ' LoadLayers.
        SupportedGeoTypes = New List(Of GeoCore.GeoType)
        SupportedGeoTypes.Add(GeoCore.GeoType.polygon)

        labMessage.Text = ""

        ' Must come after SupportedGeoTypes is filled, because loadDefaults passes that list on.
        loadDefaults()

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim valbeLix As New GeoCore.Tools.ValbeLix()
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            valbeLix.SetPath(path)
            ' filterPol limits the browse list to items whose type is polygon.
            valbeLix.Filter = AddressOf filterPol
            valbeLix.ShowDialog()
            Dim items As GeoCore.GeoFileItem = valbeLix.GeoFileItem
            ' When the dialog returns no item, the combo and the stored path are left unchanged.
            If items Is Nothing Then Exit Sub

            Dim fullFeatureName As String = items.FullFeatureName
            ' For a shapefile the full file name is stored as the next start path; for any other
            ' type its containing directory is stored.
            If items.FileType = GeoCore.GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = items.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(items.FullFileName)
            End If
            ' The chosen feature is appended without checking for duplicates and is selected, so
            ' picking the same layer twice lists it twice.
            cmbLay.Items.Add(fullFeatureName)
            Dim idx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idx
            checkData()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Function filterPol(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoCore.GeoType.polygon)
    End Function

    Private Function filterOutp(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return (fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB)
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim outLayer As String
            ' Choosing an output is refused until an input layer has been set.
            If cmbLay.Text = String.Empty Then
                Dim Risp As MsgBoxResult = MsgBox("Set input layer before.", MsgBoxStyle.OkOnly, "Warning")
                Exit Sub
            End If

            Dim valbeLix As New GeoCore.Tools.ValbeLix()
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            valbeLix.SetPath(path)
            valbeLix.Filter = AddressOf filterOutp

            Dim items As GeoCore.GeoFileItem = valbeLix.Save()
            If items IsNot Nothing Then
                ' For a file geodatabase the stored path is the geodatabase itself, while other
                ' outputs store their directory.
                If items.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Geodatabase output is addressed as the file name, a looked-up separator and the
                    ' layer name.
                    outLayer = items.FullFileName & App.StringTable.Lookup(5310) & items.LayerName
                    App.AppGlobals.Settings.outputDialogPath = items.FullFileName
                Else
                    outLayer = items.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(items.FullFileName)
                End If

                ' The writeability check runs only when the path validates. An output that fails
                ' validation is kept as it is, and one that validates but is not writeable is
                ' blanked.
                Dim isPath As Boolean = App.PathValidator.IsValidPath(outLayer, App.StringTable.Lookup(1586))
                If isPath Then
                    Dim ris2 As Boolean = App.LayerService.IsLayerFileValid(outLayer)
                    If Not ris2 Then
                        MsgBox("Output path not writeable" & vbNewLine & outLayer, MsgBoxStyle.OkOnly)
                        outLayer = String.Empty
                    End If
                End If

            Else
                outLayer = String.Empty
            End If
            ' BuildResultPath runs even on an empty outLayer. Setting txtResult also fires its
            ' TextChanged handler, so checkData runs twice here.
            Dim outLayer2 As String = App.LayerService.BuildResultPath(outLayer)
            txtResult.Text = outLayer2

            checkData()

        Catch ex As Exception
            ' Clearing the output box makes checkData report a missing output and disable Finish.
            Dim Risp As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim wizard As New AlneRix.CYVOVOOutRun(True, "FillPolygonHoles")
        Dim inFC As String = cmbLay.Text
        Dim outFC As String = txtResult.Text
        Dim tole As Double = 0
        ' A blank or non-numeric tolerance falls back to 0. For example, " 2.5 " is trimmed and
        ' gives 2.5, while "abc" gives 0.
        If IsNumeric(Trim(txtTolerance.Text)) Then tole = CDbl(Trim(txtTolerance.Text))
        Dim ris As Integer = wizard.FillPolygonHoles(inFC, outFC, tole)
        ' A return of 0 counts as success and saves the output path. Any other value clears the
        ' stored result path.
        If ris = 0 Then
            App.ResultStore.SaveResultPath(outFC)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The result dialog opens modally at this form's position with the same owner, and the
        ' wizard closes and disposes itself only after that dialog is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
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

    '------------------------------------------------------------------------------------
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkData()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkData()
    End Sub

    ''' <summary>
    ''' The checks run in order: the input is not blank, then the input passes path validation, then
    ''' the output is not blank. The first check that fails sets the message, disables Finish and
    ''' returns. The tolerance is not checked here, because Finish parses it with a fallback.
    ''' </summary>
    Private Sub checkData()

        Dim layName As String = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = "Set input layer."
            cmdFinish.Enabled = False
            Return
        End If

        Dim isFeature As Boolean = App.PathValidator.IsValidPath(layName, App.StringTable.Lookup(1586))
        If isFeature = False Then
            labMessage.Text = "Input layer is not a Feature."
            cmdFinish.Enabled = False
            Return
        End If
        ' The units label is refreshed only once the input has passed validation, so an invalid
        ' input leaves the previous units showing.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layName)

        Dim outLayer As String = txtResult.Text
        If Trim(outLayer).Length = 0 Then
            labMessage.Text = "Set output layer."
            cmdFinish.Enabled = False
            Return
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    'DBMS-------------------------------------------------
    Private Sub cmbDBMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cmbDBMS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub inputLayerChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        checkData()
    End Sub

    Private Sub outputLayerChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        checkData()
    End Sub

    Private Sub loadDefaults()

        ' Collection indexing is 1-based, so the loop runs from 1 to Count.
        Dim layers As New Collection
        Try
            layers = App.LayerService.LoadLayers(SupportedGeoTypes)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    For i = 1 To layers.Count
                        cmbLay.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            ' On any failure the combo keeps whatever layers were added before the error.
            Return
        End Try

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim textB As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to the filter's result suppresses the keystroke whenever FilterKeyChar
        ' returns True.
        e.Handled = App.NativeMethods.FilterKeyChar(textB, c, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' checkData does not read the tolerance, so a tolerance edit only re-runs the input and
        ' output checks.
        checkData()
    End Sub

End Class
