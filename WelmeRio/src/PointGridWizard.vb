' Collects the settings for a point grid layer and hands them to a CYVOVOOutRun object when Finish
' is clicked. The user picks an optional reference layer, an output layer, a grid type and cell
' sizes, and then either an extent box or an origin with integer maxima. Every control change
' funnels into checkLayshown, which re-checks the whole form from the top and enables Finish only
' when no check fails. Changes to the reference layer also pass through SetExtents, which copies
' the layer's extent into the coordinate boxes. cmdFinish_Click parses the fields again, runs the
' grid call for the chosen mode and shows the shared result dialog.
Imports GeoCore.Tools
Imports GeoCore
Imports AlneRix
Imports App

Public Class PointGridWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this path already exists when the
    ''' constructor builds the help address from it.
    ''' </summary>
    Dim helpfilename As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' These geometry types are passed to LayerService.LoadLayers to fill the layer list. They are
    ''' the same four types that OkLayer accepts in the file dialog.
    ''' </summary>
    Private lb_geomtypes As List(Of GeoType)

    Public Sub New()
        InitializeComponent()
        ' The help address is a prefix, the file path and a suffix joined with +, and the browser
        ' loads it while the form is being built.
        Dim sUrl = StringTable.Lookup(26263) + helpfilename + StringTable.Lookup(105069)
        helpBrowser.Navigate(sUrl)

        lb_geomtypes = New List(Of GeoType)
        lb_geomtypes.Add(GeoType.Point)
        lb_geomtypes.Add(GeoType.Polygon)
        lb_geomtypes.Add(GeoType.Polyline)
        lb_geomtypes.Add(GeoType.Unknown)

        labMessage.Text = ""
        Dim iret As Integer
        ' Other handlers compare the combo text against these same table strings, so the list
        ' entries and those comparisons must stay in step. The Lookup(105050) type is the default.
        iret = cmbGridType.Items.Add(StringTable.Lookup(69624))
        iret = cmbGridType.Items.Add(StringTable.Lookup(105050))
        iret = cmbGridType.Items.Add(StringTable.Lookup(69637))
        cmbGridType.Text = StringTable.Lookup(105050)

        createLayList()
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim sLayerName As String
            Dim fiLayer As GeoFileItem

            ' The picker is limited by OkLayer and is disposed right after its chosen item is
            ' read, so the item has to be taken before Dispose.
            Dim frm As New ValbeLix
            Dim path As String = AppGlobals.Settings.inputDialogPath
            frm.SetPath(path)
            frm.Filter = AddressOf OkLayer
            frm.ShowDialog()
            fiLayer = frm.GeoFileItem
            frm.Dispose()
            ' Cancelling leaves both the layer list and the remembered start path unchanged.
            If IsNothing(fiLayer) Then Return
            sLayerName = fiLayer.FullFeatureName
            ' For a file geodatabase the database path itself becomes the next start folder. For
            ' any other file only its directory does.
            Select Case fiLayer.FileType
                Case GeoFileType.FileGDB
                    AppGlobals.Settings.inputDialogPath = fiLayer.FullFileName
                Case Else
                    AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fiLayer.FullFileName)
            End Select

            ' Items.Add keeps duplicates, so picking the same layer twice lists it twice.
            ' Selecting the new entry changes the combo text, which also raises cmbLay_TextChanged
            ' and so runs SetExtents.
            cmbLay.Items.Add(sLayerName)
            'последний слой выделяю
            Dim ilastind As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ilastind
            checkLayshown()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function OkLayer(e As FileItem) As Boolean
        ' A layer passes if its geometry is point, polygon, polyline or unknown. Or evaluates all
        ' four comparisons, unlike OrElse.
        Return (e.GeoItem.GeoType = GeoType.Point) Or (e.GeoItem.GeoType = GeoType.Polygon) Or (e.GeoItem.GeoType = GeoType.Polyline) Or (e.GeoItem.GeoType = GeoType.Unknown)
    End Function

    Private Function OkLayerSave(e As FileItem) As Boolean
        ' Output may only go to a file geodatabase or a shapefile.
        Return (e.GeoItem.FileType = GeoFileType.FileGDB) Or (e.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim sLayFile As String
            Dim bFileName, bLayerName As Boolean
            Dim fiLayer As GeoFileItem

            Dim frm As New ValbeLix
            Dim path As String = AppGlobals.Settings.outputDialogPath
            frm.SetPath(path)
            frm.Filter = AddressOf OkLayerSave
            ' Save returns Nothing on cancel, and that branch leaves sLayFile empty.
            fiLayer = frm.Save()
            If Not IsNothing(fiLayer) Then
                Select Case fiLayer.FileType
                    Case GeoFileType.FileGDB
                        ' A geodatabase target is addressed as the database path, a separator
                        ' string from the table and the layer name. A shapefile is addressed by
                        ' its file path alone.
                        sLayFile = fiLayer.FullFileName & StringTable.Lookup(5310) & fiLayer.LayerName
                        AppGlobals.Settings.outputDialogPath = fiLayer.FullFileName
                    Case Else
                        sLayFile = fiLayer.FullFileName
                        AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fiLayer.FullFileName)
                End Select

                ' The file-name check runs only when the path passes PathValidator. A rejected
                ' name shows a message and empties the path.
                bLayerName = PathValidator.IsValidPath(sLayFile, StringTable.Lookup(1586))
                If bLayerName Then
                    bFileName = LayerService.IsLayerFileValid(sLayFile)
                    If bFileName = False Then
                        Dim iret = MsgBox("non supported file name - " & sLayFile)
                        sLayFile = String.Empty
                    End If
                End If
            Else
                sLayFile = String.Empty
            End If

            Dim ResLayer As String
            ' BuildResultPath runs even for an empty path, and its result, not sLayFile, is the
            ' value Finish later reads. Writing txtResult also raises txtResult_TextChanged, so
            ' validation runs twice here.
            ResLayer = LayerService.BuildResultPath(sLayFile)
            txtResult.Text = ResLayer
            checkLayshown()
        Catch ex As Exception
            Dim iret = MsgBox(ex.Message)
            ' Clearing the output on error makes checkLayshown disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        ' This object is created before any input is read, so it exists even when the parsing
        ' below returns early.
        Dim retClass As New CYVOVOOutRun(False, StringTable.Lookup(23134))

        Dim ResLayer, RefLayer, GridType As String
        Dim doExtents As Boolean
        Dim PointSizeX, PointSizeY As Double
        Dim OriginX, OriginY As Double
        Dim MaxPointX, MaxPointY As Double
        Dim iMaxPointX, iMaxPointY As Integer

        Dim DoRefLayer As Boolean

        ResLayer = txtResult.Text
        If chkRefLayer.Checked Then
            DoRefLayer = True
        Else
            DoRefLayer = False
        End If
        RefLayer = cmbLay.Text
        GridType = cmbGridType.Text
        If opExtents.Checked Then
            doExtents = True
        Else
            doExtents = False
        End If
        ' Each field is parsed again here. checkLayshown normally keeps Finish disabled on bad
        ' input, so these silent returns, which show no message, act only as a fallback. All six
        ' fields must be numeric in both modes.
        If IsNumeric(Trim(txtSizeX.Text)) Then
            PointSizeX = Convert.ToDouble(Trim(txtSizeX.Text))
        Else
            Return
        End If
        If IsNumeric(Trim(txtSizeY.Text)) Then
            PointSizeY = Convert.ToDouble(Trim(txtSizeY.Text))
        Else
            Return
        End If
        If IsNumeric(Trim(txtMinX.Text)) Then
            OriginX = Convert.ToDouble(Trim(txtMinX.Text))
        Else
            Return
        End If
        If IsNumeric(Trim(txtMinY.Text)) Then
            OriginY = Convert.ToDouble(Trim(txtMinY.Text))
        Else
            Return
        End If

        If IsNumeric(Trim(txtMaxX.Text)) Then
            MaxPointX = Convert.ToDouble(Trim(txtMaxX.Text))
            ' Implicit Double to Integer conversion rounds to the nearest whole number, with
            ' halves going to the even one: 10.4 gives 10, 2.5 gives 2 and 3.5 gives 4. A value
            ' beyond the Integer range throws OverflowException.
            iMaxPointX = MaxPointX
        Else
            Return
        End If
        If IsNumeric(Trim(txtMaxY.Text)) Then
            MaxPointY = Convert.ToDouble(Trim(txtMaxY.Text))
            iMaxPointY = MaxPointY
        Else
            Return
        End If
        Dim ires As Integer
        ' Extent mode passes the corner doubles after the reference-layer arguments. Origin mode
        ' passes the rounded integer maxima before them, so the argument order differs between the
        ' two calls.
        If doExtents Then
            ires = retClass.PointGridExtent(ResLayer, GridType, PointSizeX, PointSizeY, DoRefLayer, RefLayer, OriginX, OriginY, MaxPointX, MaxPointY)
        Else
            ires = retClass.PointGridOrigin(ResLayer, GridType, PointSizeX, PointSizeY, iMaxPointX, iMaxPointY, DoRefLayer, RefLayer, OriginX, OriginY)
        End If

        ' A return of 0 counts as success and stores the output path for viewing. Any other value
        ' clears the stored path.
        If ires = 0 Then ''открытие выходного слоя
            ResultStore.SaveResultPath(ResLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = "" ''форма просмотра не открывается
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The shared result dialog opens modally at the wizard's top-left corner under the
        ' wizard's owner. The wizard closes and disposes itself only after that dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
        Return
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The reference layer name drives both the coordinate boxes and the units labels, so every
    ''' text change refreshes both, including typed text.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        SetExtents()
        checkLayshown()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkLayshown()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets labMessage and
    ''' disables Finish. Only a form that passes every check clears the message and enables Finish.
    ''' Apart from those two, this method writes only the units labels.
    ''' </summary>
    Private Sub checkLayshown()
        Dim sLayPath, sLayName As String

        sLayPath = txtResult.Text
        If Trim(sLayPath).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Return
        End If

        If Not IsNumeric(Trim(txtSizeX.Text)) Then
            labMessage.Text = StringTable.Lookup(91618)
            cmdFinish.Enabled = False
            Return
        Else
            ' A size of 0 or -5 fails here, and so does any non-numeric text.
            If Convert.ToDouble(Trim(txtSizeX.Text)) <= 0.0 Then
                labMessage.Text = StringTable.Lookup(91618)
                cmdFinish.Enabled = False
                Return
            End If
        End If
        If Not IsNumeric(Trim(txtSizeY.Text)) Then
            labMessage.Text = StringTable.Lookup(91618)
            cmdFinish.Enabled = False
            Return
        Else
            If Convert.ToDouble(Trim(txtSizeY.Text)) <= 0.0 Then
                labMessage.Text = StringTable.Lookup(91618)
                cmdFinish.Enabled = False
                Return
            End If
        End If

        ' In origin mode both maxima must be positive. 0 fails, but 0.4 passes here even though
        ' Finish later rounds it to 0.
        If opOrigin.Checked Then
            If Not IsNumeric(Trim(txtMaxX.Text)) Then
                labMessage.Text = StringTable.Lookup(104191)
                cmdFinish.Enabled = False
                Return
            Else
                If Convert.ToDouble(Trim(txtMaxX.Text)) <= 0.0 Then
                    labMessage.Text = StringTable.Lookup(104191)
                    cmdFinish.Enabled = False
                    Return
                End If
            End If
            If Not IsNumeric(Trim(txtMaxY.Text)) Then
                labMessage.Text = StringTable.Lookup(104268)
                cmdFinish.Enabled = False
                Return
            Else
                If Convert.ToDouble(Trim(txtMaxY.Text)) <= 0.0 Then
                    labMessage.Text = StringTable.Lookup(104339)
                    cmdFinish.Enabled = False
                    Return
                End If
            End If
        End If

        sLayName = cmbLay.Text
        ' With the reference layer checked, the layer must be named and have a valid path, and its
        ' units fill both labels. The coordinate boxes are not checked on this branch.
        If chkRefLayer.Checked Then
            If Trim(sLayName).Length = 0 Then
                labMessage.Text = StringTable.Lookup(104412)
                cmdFinish.Enabled = False
                Return
            End If
            If Not PathValidator.IsValidPath(sLayName, StringTable.Lookup(1586)) Then
                labMessage.Text = StringTable.Lookup(51092)
                cmdFinish.Enabled = False
                Return
            End If
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(sLayName)
            lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(sLayName)
        Else
            ' Without a reference layer, the units labels show the layer's units when a valid name
            ' is present, and the fallback table string otherwise. A missing layer does not fail
            ' validation here.
            If Trim(sLayName).Length = 0 Then
                lblUnits.Text = StringTable.Lookup(1586)
                lblUnits1.Text = StringTable.Lookup(1586)
            Else
                If Not PathValidator.IsValidPath(sLayName, StringTable.Lookup(1586)) Then
                    lblUnits.Text = StringTable.Lookup(1586)
                    lblUnits1.Text = StringTable.Lookup(1586)
                Else
                    lblUnits.Text = LayerService.GetLayerSrefLinearUnits(sLayName)
                    lblUnits1.Text = LayerService.GetLayerSrefLinearUnits(sLayName)
                End If
            End If

            ' Extent mode needs all four boxes to be numeric, of any sign. Origin mode needs only
            ' the maxima, whose sign was already checked above.
            If opExtents.Checked Then
                If Not IsNumeric(Trim(txtMinX.Text)) Then
                    labMessage.Text = StringTable.Lookup(104465)
                    cmdFinish.Enabled = False
                    Return
                End If
                If Not IsNumeric(Trim(txtMinY.Text)) Then
                    labMessage.Text = StringTable.Lookup(104506)
                    cmdFinish.Enabled = False
                    Return
                End If
                If Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = StringTable.Lookup(104547)
                    cmdFinish.Enabled = False
                    Return
                End If
                If Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = StringTable.Lookup(104590)
                    cmdFinish.Enabled = False
                    Return
                End If
            Else
                If Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = StringTable.Lookup(104631)
                    cmdFinish.Enabled = False
                    Return
                End If

                If Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = StringTable.Lookup(104678)
                    cmdFinish.Enabled = False
                    Return
                End If
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub createLayList()
        Dim colApps As New Collection
        Try
            colApps = LayerService.LoadLayers(lb_geomtypes)
            If IsNothing(colApps) Then Return
            If colApps.Count > 0 Then
                ' Collection is 1-based, hence the loop from 1 to Count. Exceptions from loading are
                ' shown in a message box, leaving the list empty or partly filled.
                For i = 1 To colApps.Count
                    cmbLay.Items.Add(colApps(i))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtSizeX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSizeX.KeyPress, txtSizeY.KeyPress
        ' Both size boxes use the same key filter with False. The minimum boxes, and the maximum
        ' boxes in extent mode, pass True instead.
        Dim tb As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, ch, False)
    End Sub

    Private Sub SizeX_TextChanged(sender As Object, e As EventArgs) Handles txtSizeX.TextChanged, txtSizeY.TextChanged
        ' For every grid type except Lookup(105050), Y copies X. That copy raises this handler
        ' again for txtSizeY, which copies the same text and leaves it as it is.
        If cmbGridType.Text <> StringTable.Lookup(105050) Then txtSizeY.Text = txtSizeX.Text

        checkLayshown()
    End Sub

    Private Sub txtMaxX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxX.KeyPress, txtMaxY.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        ' In origin mode the maxima accept only integer keystrokes, which matches the Integer
        ' conversion in Finish.
        If opOrigin.Checked Then
            e.Handled = NativeMethods.FilterIntegerKeyChar(tb, ch)
        Else
            e.Handled = NativeMethods.FilterKeyChar(tb, ch, True)
        End If
    End Sub

    Private Sub txtMaxX_TextChanged(sender As Object, e As EventArgs) Handles txtMaxX.TextChanged, txtMaxY.TextChanged
        checkLayshown()
    End Sub

    Private Sub txtMinX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinX.KeyPress, txtMinY.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim ch As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, ch, True)
    End Sub

    Private Sub txtMinX_TextChanged(sender As Object, e As EventArgs) Handles txtMinX.TextChanged, txtMinY.TextChanged
        checkLayshown()
    End Sub

    Private Sub cmbGridType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGridType.SelectedIndexChanged
        Dim gridType = cmbGridType.Text
        ' The first and third grid types hide the Y size and copy X into it, so both sizes end up
        ' equal. Only the Lookup(105050) type shows a separate Y.
        If gridType = StringTable.Lookup(69624) Then
            txtSizeY.Text = txtSizeX.Text
            txtSizeY.Visible = False
            labSizeY.Visible = False
            lblUnits1.Visible = False
        Else
            If gridType = StringTable.Lookup(105050) Then
                txtSizeY.Visible = True
                labSizeY.Visible = True
                lblUnits1.Visible = True
            Else
                txtSizeY.Text = txtSizeX.Text
                txtSizeY.Visible = False
                labSizeY.Visible = False
                lblUnits1.Visible = False
            End If
        End If

        checkLayshown()
    End Sub

    Private Sub chkRefLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRefLayer.CheckedChanged
        checkLayshown()
    End Sub

    ''' <summary>
    ''' This handler serves both radio buttons, so a single switch can run it twice. The body reads
    ''' only the current state, so a repeated run gives the same result. Switching to origin resets
    ''' both maximum boxes to a table string, which discards any extent values.
    ''' </summary>
    Private Sub opExtents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opOrigin.CheckedChanged, opExtents.CheckedChanged
        If opExtents.Checked Then
            '' Set labels to extents
            labMinX.Text = StringTable.Lookup(62859)
            labMinY.Text = StringTable.Lookup(62968)
            labMaxX.Text = StringTable.Lookup(63024)
            labMaxY.Text = StringTable.Lookup(63035)
        Else
            '' Set labels to origin
            labMinX.Text = StringTable.Lookup(53876)
            labMinY.Text = StringTable.Lookup(53846)
            labMaxX.Text = StringTable.Lookup(104725)
            labMaxY.Text = StringTable.Lookup(104754)
            txtMaxX.Text = StringTable.Lookup(7799)
            txtMaxY.Text = StringTable.Lookup(7799)
        End If
        ' Without a reference layer, the coordinate values the user typed are kept across mode
        ' switches.
        If chkRefLayer.Checked Then
            SetExtents()
        End If
        checkLayshown()
    End Sub

    ''' <summary>
    ''' Copies the reference layer's extent into the coordinate boxes. A blank name, an invalid path
    ''' or a layer with no extent resets the boxes to a table string instead.
    ''' </summary>
    Private Sub SetExtents()
        Dim refLayer As String
        Dim doRef As Boolean

        refLayer = cmbLay.Text
        doRef = True

        If Trim(refLayer).Length = 0 Then doRef = False
        If doRef Then
            If Not PathValidator.IsValidPath(refLayer, StringTable.Lookup(1586)) Then doRef = False
        End If
        If doRef Then
            Dim lyrextent As Extent = LayerService.GetLayerExtent(refLayer)
            If lyrextent Is Nothing Then
                txtMinX.Text = StringTable.Lookup(7799)
                txtMinY.Text = StringTable.Lookup(7799)
                txtMaxX.Text = StringTable.Lookup(7799)
                txtMaxY.Text = StringTable.Lookup(7799)
            Else
                ' In origin mode only the minimum corner comes from the layer, and the maximum
                ' boxes keep their integer values.
                If opExtents.Checked Then
                    txtMinX.Text = lyrextent.MinX.ToString
                    txtMinY.Text = lyrextent.MinY.ToString
                    txtMaxX.Text = lyrextent.MaxX.ToString
                    txtMaxY.Text = lyrextent.MaxY.ToString
                Else
                    txtMinX.Text = lyrextent.MinX.ToString
                    txtMinY.Text = lyrextent.MinY.ToString
                End If
            End If
        Else
            ' With no usable layer, origin mode resets only the two minimum boxes, while extent
            ' mode resets all four.
            If opOrigin.Checked Then
                txtMinX.Text = StringTable.Lookup(7799)
                txtMinY.Text = StringTable.Lookup(7799)
            Else
                txtMinX.Text = StringTable.Lookup(7799)
                txtMinY.Text = StringTable.Lookup(7799)
                txtMaxX.Text = StringTable.Lookup(7799)
                txtMaxY.Text = StringTable.Lookup(7799)
            End If
        End If
    End Sub

End Class
