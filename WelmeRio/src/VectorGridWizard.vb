' Collects the settings for a grid of hexagon or square cells and passes them to an
' AlneRix.CYVOVOOutRun engine. The constructor opens the help page, fills the layer list from
' LayerService and preselects the square grid type. Input and output paths come from ValbeLix
' dialogs, and each dialog's last folder is written back to the shared settings. Changes to the
' inputs re-run waitForValueNotEmpty, which enables or disables cmdFinish. cmdFinish_Click parses
' the fields again, runs the extent or origin variant, reports through the shared result dialog,
' then closes and disposes the form.
Imports GeoCore
Imports GeoCore.Tools

Public Class VectorGridWizard
    ''' <summary>
    ''' Built by plain concatenation, so Workspace.Info.DirectoryPath must already end with a
    ''' separator; the value is used only to build the help page's file URL.
    ''' </summary>
    Private tpath As String = App.AppContext.Workspace.Info.DirectoryPath + "TorvaRiaXHelp\html\"

    Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim htmlCall As String = "file://" & tpath & "tools\tool_vectorgrid.html#start"
        helpBrowser.Navigate(htmlCall)

        ' Must be filled before fillLayerPath on the last constructor line, because LoadLayers
        ' receives this list; it holds the same four types that VectorFilter accepts.
        geoTypes = New List(Of GeoType)
        geoTypes.Add(GeoType.Polyline)
        geoTypes.Add(GeoType.Polygon)
        geoTypes.Add(GeoType.Point)
        geoTypes.Add(GeoType.Raster)

        labMessage.Text = ""

        ' HEXAGON becomes index 0 and SQUARE index 1; setting Text to SQUARE selects that entry,
        ' and cmbGridType.Text is later sent to the engine unchanged as the grid type.
        cmbGridType.Items.Add(lanImport)
        cmbGridType.Items.Add(lanNewVGrid)
        cmbGridType.Text = lanNewVGrid

        ' Only appends layer names; it selects none, so cmbLay stays empty until the user picks or
        ' browses.
        fillLayerPath()

    End Sub

    Private geoTypes As List(Of GeoType)

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim namItem As String
            Dim geoFileItem As GeoFileItem
            Dim Fdlg As New ValbeLix
            Dim LayerPath As String = App.AppGlobals.Settings.inputDialogPath
            Fdlg.SetPath(LayerPath)
            Fdlg.Filter = AddressOf VectorFilter
            Fdlg.ShowDialog()
            geoFileItem = Fdlg.GeoFileItem
            If geoFileItem Is Nothing Then Exit Sub Else namItem = geoFileItem.FullFeatureName
            ' A FileGDB item's FullFileName is stored whole, while other items keep only their
            ' directory, so the next input dialog reopens in the same place.
            If geoFileItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' Appended even if the name is already listed, so browsing twice to one layer leaves
            ' duplicates; selecting the new entry changes cmbLay.Text, which fires
            ' cmbLay_TextChanged and fills the coordinates from that layer.
            cmbLay.Items.Add(namItem)
            Dim idx As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idx
            waitForValueNotEmpty()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function VectorFilter(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polyline) _
            Or (item.GeoItem.GeoType = GeoType.Polygon) _
            Or (item.GeoItem.GeoType = GeoType.Point) _
            Or (item.GeoItem.GeoType = GeoType.Raster)
    End Function

    ''' <summary>
    ''' Limits save targets to FileGDB or Shapefile items.
    ''' </summary>
    Private Function DataSetFilter(ByVal item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB) _
            Or (item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            Dim namItem As String
            Dim ex As Boolean
            Dim fExists As Boolean
            Dim geoFileItem As GeoFileItem
            Dim Fdlg As New ValbeLix
            Dim LayerPath As String = App.AppGlobals.Settings.outputDialogPath

            Fdlg.SetPath(LayerPath)
            Fdlg.Filter = AddressOf DataSetFilter
            ' Save returns Nothing when the dialog is cancelled, which leads to the empty-name
            ' branch below.
            geoFileItem = Fdlg.Save()
            Dim OGRfileName As String
            If geoFileItem IsNot Nothing Then
                If geoFileItem.FileType = GeoFileType.FileGDB Then
                    ' Inside a FileGDB the layer name is appended to the database path with
                    ' LayerSign, so a single string carries both parts.
                    namItem = geoFileItem.FullFileName & App.AppGlobals.LayerSign & geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    namItem = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                ' An existing path must already be a valid layer file; if it is not, the name is
                ' dropped after the message, while a path that does not exist yet is kept as a new
                ' output.
                fExists = App.PathValidator.IsValidPath((namItem), "m")
                If fExists Then
                    ex = App.LayerService.IsLayerFileValid(namItem)
                    If Not ex Then
                        Dim res As MsgBoxResult = MsgBox(lanCreateFile & namItem)
                        namItem = String.Empty
                    End If
                End If
            Else
                namItem = String.Empty
            End If

            ' Cancel and rejection both pass an empty string here; whatever BuildResultPath
            ' returns is shown in txtResult, and a changed text also fires txtResult_TextChanged.
            OGRfileName = App.LayerService.BuildResultPath(namItem)
            Me.txtResult.Text = OGRfileName

            waitForValueNotEmpty()

        Catch ex As Exception
            Dim res As Microsoft.VisualBasic.MsgBoxResult
            res = MsgBox(ex.Message)
            ' An empty result makes the next validation fail at its first check, keeping Finish
            ' disabled.
            txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim w As New AlneRix.CYVOVOOutRun(True, lanExecute)

        Dim geoFileName As String = txtResult.Text
        Dim addLayer As Boolean
        If chkRefLayer.Checked Then addLayer = True Else addLayer = False
        Dim geoLayer As String = cmbLay.Text
        Dim gridType As String = cmbGridType.Text

        Dim isExtents As Boolean
        Dim intDimX As Double
        Dim intDimY As Double
        Dim intOriginX As Double
        Dim intOriginY As Double
        Dim intMaxX As Integer
        Dim intMaxY As Integer
        Dim doubMaxX As Double
        Dim doubMaxY As Double
        Dim ok As Integer

        If opExtents.Checked Then isExtents = True Else isExtents = False

        ' Every field is parsed again here, and a non-numeric value ends the click with no
        ' message; the min fields are validated beforehand only in extent mode without a reference
        ' layer, so in other cases this is the only check on them.
        If IsNumeric(Trim(txtSizeX.Text)) Then intDimX = Convert.ToDouble(Trim(txtSizeX.Text)) Else Exit Sub
        If IsNumeric(Trim(txtSizeY.Text)) Then intDimY = Convert.ToDouble(Trim(txtSizeY.Text)) Else Exit Sub
        If IsNumeric(Trim(txtMinX.Text)) Then intOriginX = Convert.ToDouble(Trim(txtMinX.Text)) Else Exit Sub
        If IsNumeric(Trim(txtMinY.Text)) Then intOriginY = Convert.ToDouble(Trim(txtMinY.Text)) Else Exit Sub
        ' In origin mode the max fields are cell counts and go to the engine as Integer; CInt
        ' rounds half to even, so 12.5 becomes 12 and 13.5 becomes 14, while extent mode passes
        ' the unrounded doubles.
        If IsNumeric(Trim(txtMaxX.Text)) Then doubMaxX = Convert.ToDouble(Trim(txtMaxX.Text)) : intMaxX = CInt(doubMaxX) Else Exit Sub
        If IsNumeric(Trim(txtMaxY.Text)) Then doubMaxY = Convert.ToDouble(Trim(txtMaxY.Text)) : intMaxY = CInt(doubMaxY) Else Exit Sub
        If isExtents Then
            ok = w.VectorGridExtent(geoFileName, gridType, intDimX, intDimY, addLayer, geoLayer, intOriginX, intOriginY, doubMaxX, doubMaxY)
        Else
            ok = w.VectorGridOrigin(geoFileName, gridType, intDimX, intDimY, intMaxX, intMaxY, addLayer, geoLayer, intOriginX, intOriginY)
        End If

        ' A return of 0 counts as success and is the only case that records the result path; any
        ' other value clears it.
        If ok = 0 Then
            App.ResultStore.SaveResultPath(geoFileName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = lanFinishedNoErrors
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = lanErrorsOccurred
        End If

        ' The shared dialog opens at the wizard's top-left corner with the same owner and is shown
        ' modally, so the wizard is closed and disposed only after the user dismisses it.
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

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Fires both when the user types and when an item is selected; the coordinates are refilled
    ''' first so that the following validation sees the new values.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        fillOriginExtent()
        waitForValueNotEmpty()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        waitForValueNotEmpty()
    End Sub

    ''' <summary>
    ''' Runs its checks in a fixed order, and the first failure sets one message, disables Finish
    ''' and returns. For example, an empty result path with a cell size of 0 shows lanNeedLayer, not
    ''' lanNeedPositive_0. Only a full pass clears the message and enables Finish.
    ''' </summary>
    Private Sub waitForValueNotEmpty()
        Dim GeoFileName As String
        GeoFileName = txtResult.Text
        If Trim(GeoFileName).Length = 0 Then
            labMessage.Text = lanNeedLayer
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not IsNumeric(Trim(txtSizeX.Text)) Then
            labMessage.Text = lanNeedPositive_0
            cmdFinish.Enabled = False
            Exit Sub
        ElseIf Convert.ToDouble(Trim(txtSizeX.Text)) <= 0 Then
            labMessage.Text = lanNeedPositive_0
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not IsNumeric(Trim(txtSizeY.Text)) Then
            labMessage.Text = lanNeedPositive_0
            cmdFinish.Enabled = False
            Exit Sub
        ElseIf Convert.ToDouble(Trim(txtSizeY.Text)) <= 0 Then
            labMessage.Text = lanNeedPositive_0
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' In origin mode the max fields are cell counts and must be positive; in extent mode they
        ' are coordinates, so zero or negative values are allowed.
        If opOrigin.Checked Then
            If Not IsNumeric(Trim(txtMaxX.Text)) Then
                labMessage.Text = lanNeedMax
                cmdFinish.Enabled = False
                Exit Sub
            ElseIf Convert.ToDouble(Trim(txtMaxX.Text)) <= 0 Then
                labMessage.Text = lanNeedMax
                cmdFinish.Enabled = False
                Exit Sub
            End If
            If Not IsNumeric(Trim(txtMaxY.Text)) Then
                labMessage.Text = lanNeedMax
                cmdFinish.Enabled = False
                Exit Sub
            ElseIf Convert.ToDouble(Trim(txtMaxY.Text)) <= 0 Then
                labMessage.Text = lanNeedMax
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Dim geoLayer As String = cmbLay.Text
        ' With the reference layer checked, cmbLay must hold a valid path, the unit labels show
        ' that layer's linear units, and the min and max fields are not checked in this branch.
        If chkRefLayer.Checked Then
            If Trim(geoLayer).Length = 0 Then
                labMessage.Text = lanNeedLayer
                cmdFinish.Enabled = False
                Exit Sub
            Else
                If Not App.PathValidator.IsValidPath((geoLayer), "m") Then
                    labMessage.Text = lanLayerNotValid
                    cmdFinish.Enabled = False
                    Exit Sub
                Else
                    lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(geoLayer)
                    lblUnits1.Text = App.LayerService.GetLayerSrefLinearUnits(geoLayer)
                End If
            End If
        Else
            ' Without a reference layer the units fall back to "m" unless cmbLay holds a valid
            ' path, and the coordinate fields are then checked according to the selected mode.
            If Trim(geoLayer).Length = 0 Then
                lblUnits.Text = "m"
                lblUnits1.Text = "m"
            Else
                If Not App.PathValidator.IsValidPath((geoLayer), "m") Then
                    lblUnits.Text = "m"
                    lblUnits1.Text = "m"
                Else
                    lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(geoLayer)
                    lblUnits1.Text = App.LayerService.GetLayerSrefLinearUnits(geoLayer)
                End If
            End If
            If opExtents.Checked Then
                If Not IsNumeric(Trim(txtMinX.Text)) Then
                    labMessage.Text = lanNeedMin
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
                If Not IsNumeric(Trim(txtMinY.Text)) Then
                    labMessage.Text = lanNeedMin
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
                If Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = lanNeedMax
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
                If Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = lanNeedMax
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                If Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = lanNeedMax
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
                If Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = lanNeedMax
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub fillLayerPath()
        ' Collection indexes start at 1, which is why the loop below runs from 1 to Count.
        Dim GeoLayers As New Collection
        ' A failure while loading is shown in a message box, leaving whatever entries were already
        ' added.
        Try
            GeoLayers = App.LayerService.LoadLayers(Me.geoTypes)
            ' A missing or empty result leaves the list as it was, without a message.
            If GeoLayers Is Nothing Then Exit Sub
            If GeoLayers.Count <= 0 Then Exit Sub
            Dim K As Integer
            Dim I As Integer
            K = GeoLayers.Count
            Dim idx As Integer
            For I = 1 To K
                idx = cmbLay.Items.Add(GeoLayers(I))
            Next I
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When the filter returns True, Handled is set and the keystroke is discarded; the size fields
    ''' pass False where the min fields pass True.
    ''' </summary>
    Private Sub CapturesOnlyNumbers(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSizeX.KeyPress, txtSizeY.KeyPress
        Dim t As TextBox = sender
        Dim c As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(t, c, False)
    End Sub

    Private Sub txtSizeX_TextChanged(sender As Object, e As EventArgs) Handles txtSizeX.TextChanged, txtSizeY.TextChanged
        waitForValueNotEmpty()
    End Sub

    ''' <summary>
    ''' In origin mode the max fields are whole cell counts, so only integer keys are let through;
    ''' in extent mode they use the same filter as the min fields.
    ''' </summary>
    Private Sub CapturesOnlyNumbers2(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxY.KeyPress, txtMaxX.KeyPress
        Dim t As TextBox = sender
        Dim c As Char = e.KeyChar
        If opOrigin.Checked Then
            e.Handled = App.NativeMethods.FilterIntegerKeyChar(t, c)
        Else
            e.Handled = App.NativeMethods.FilterKeyChar(t, c, True)
        End If
    End Sub

    Private Sub txtMaxX_TextChanged(sender As Object, e As EventArgs) Handles txtMaxY.TextChanged, txtMaxX.TextChanged
        waitForValueNotEmpty()
    End Sub

    Private Sub CapturesOnlyNumbers3(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinY.KeyPress, txtMinX.KeyPress
        Dim t As TextBox = sender
        Dim c As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(t, c, True)
    End Sub

    Private Sub txtMinX_TextChanged(sender As Object, e As EventArgs) Handles txtMinY.TextChanged, txtMinX.TextChanged
        waitForValueNotEmpty()
    End Sub

    Private Sub cmbGridType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGridType.SelectedIndexChanged
        waitForValueNotEmpty()
    End Sub

    Private Sub chkRefLayer_CheckedChanged(sender As Object, e As EventArgs) Handles chkRefLayer.CheckedChanged
        waitForValueNotEmpty()
    End Sub


    ''' <summary>
    ''' Both option buttons share this handler, so a single switch runs it twice, once for the
    ''' button turning off and once for the one turning on. Switching to origin resets both counts
    ''' to 1000 cells.
    ''' </summary>
    Private Sub opOrigin_CheckedChanged(sender As Object, e As EventArgs) Handles opOrigin.CheckedChanged, opExtents.CheckedChanged
        If opExtents.Checked Then
            labMinX.Text = "Min X"
            labMinY.Text = "Min Y"
            labMaxX.Text = "Max X"
            labMaxY.Text = "Max Y"
        Else
            labMinX.Text = "Origin X"
            labMinY.Text = "Origin Y"
            labMaxX.Text = "Width in X cell"
            labMaxY.Text = "Width in Y cell"

            txtMaxX.Text = "1000"
            txtMaxY.Text = "1000"
        End If
        If chkRefLayer.Checked Then fillOriginExtent()
        waitForValueNotEmpty()
    End Sub

    ''' <summary>
    ''' Reads the extent of the layer in cmbLay when its path is valid. In origin mode only the
    ''' lower-left corner is copied, and the cell counts are left as they are. If GetLayerExtent
    ''' returns Nothing, all four fields become 1000 in either mode. With no valid layer, origin
    ''' mode resets only the origin, while extent mode resets all four. Each text change here
    ''' re-runs validation through the text boxes' handlers.
    ''' </summary>
    Private Sub fillOriginExtent()
        Dim GeoLayer As String = cmbLay.Text
        Dim dbexists As Boolean = True
        If Trim(GeoLayer).Length = 0 Then dbexists = False
        If dbexists Then
            If Not App.PathValidator.IsValidPath((GeoLayer), "m") Then dbexists = False
        End If
        If dbexists Then
            Dim rec As App.Extent = App.LayerService.GetLayerExtent(GeoLayer)
            If rec Is Nothing Then
                txtMinX.Text = "1000"
                txtMinY.Text = "1000"
                txtMaxX.Text = "1000"
                txtMaxY.Text = "1000"
            Else
                If opExtents.Checked Then
                    txtMinX.Text = rec.MinX.ToString
                    txtMinY.Text = rec.MinY.ToString
                    txtMaxX.Text = rec.MaxX.ToString
                    txtMaxY.Text = rec.MaxY.ToString
                Else
                    txtMinX.Text = rec.MinX.ToString
                    txtMinY.Text = rec.MinY.ToString
                End If

            End If
        Else
            If opOrigin.Checked Then
                txtMinX.Text = "1000"
                txtMinY.Text = "1000"
            Else
                txtMinX.Text = "1000"
                txtMinY.Text = "1000"
                txtMaxX.Text = "1000"
                txtMaxY.Text = "1000"
            End If
        End If
    End Sub


End Class

''' <summary>
''' VectorGridWizard's texts (each gives its own name) and its two grid types, sent as they are to
''' VectorGridExtent/VectorGridOrigin: the engine makes hexagons for "HEXAGON" and rectangles for
''' "SQUARE" (its default, as the rectangular point grid is PointGridWizard's).
''' </summary>
Friend Module VectorGridStrings
    Friend Const lanImport As String = "HEXAGON"
    Friend Const lanNewVGrid As String = "SQUARE"
    Friend Const lanExecute As String = "lanExecute"
    Friend Const lanCreateFile As String = "lanCreateFile"
    Friend Const lanFinishedNoErrors As String = "lanFinishedNoErrors"
    Friend Const lanErrorsOccurred As String = "lanErrorsOccurred"
    Friend Const lanNeedLayer As String = "lanNeedLayer"
    Friend Const lanNeedPositive_0 As String = "lanNeedPositive_0"
    Friend Const lanNeedMax As String = "lanNeedMax"
    Friend Const lanNeedMin As String = "lanNeedMin"
    Friend Const lanLayerNotValid As String = "lanLayerNotValid"
End Module
