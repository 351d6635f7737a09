' Collects the settings for building a grid of triangle, square or hexagon tiles and passes them
' to a tile generator. The constructor fills the shape and size combo boxes and preloads vector
' layers into cmbLay. The input and output buttons pick layers through a file dialog and remember
' the folder in AppGlobals.Settings. Every edit of a box, combo or option button runs
' validateForm, which enables cmdFinish only when the inputs for the chosen mode (extent, or
' origin plus counts) are valid. cmdFinish parses the boxes again, calls CreateTilesExtent or
' CreateTilesOrigin, records the output path on success and shows the shared result dialog.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App

Partial Public Class CreateTilesWizard
    ''' <summary>
    ''' Built when the field is initialised, before New runs, by plain concatenation: no separator
    ''' is inserted, so the path only resolves if DirectoryPath already ends with one.
    ''' </summary>
    Private pathHelp As String = App.AppContext.Workspace.Info.DirectoryPath & "CreateRaster.html"
    ''' <summary>
    ''' The four geometry kinds handed to LayerService.LoadLayers to pick which layers are
    ''' preloaded; they match the kinds accepted by isVectorFileRasterSetter.
    ''' </summary>
    Private geoTypes As List(Of GeoType)

    Public Sub New()

        InitializeComponent()

        ' The local help path is prefixed with the file scheme so the embedded browser can open
        ' it.
        Dim uri As String = "file:///" & pathHelp & ""
        helpBrowser.Navigate(uri)

        '- filling geo-types
        geoTypes = New List(Of GeoType)
        geoTypes.Add(GeoType.Polygon)
        geoTypes.Add(GeoType.Polyline)
        geoTypes.Add(GeoType.Point)
        geoTypes.Add(GeoType.Text)

        ' Cleared before anything can trigger validateForm, which sets it again.
        labMessage.Text = ""
        '---- Tile shape
        Dim index1 As Int32 = cmbShape.Items.Add("tritile")
        Dim index2 As Int32 = cmbShape.Items.Add("sqtile")
        cmbShape.Items.Add("hextile")
        ' Setting Text selects the hex entry, and the picture set next is the flat hex to match
        ' that default.
        cmbShape.Text = "hextile"
        picShape.Image = ButtonImages.hex_flat

        '---- "Size represents" combobox
        Dim sizeIndex1 As Int32 = cmbSizeRepresents.Items.Add("sizeside")
        Dim sizeIndex2 As Int32 = cmbSizeRepresents.Items.Add("sizediameter")
        Dim sizeIndex3 As Int32 = cmbSizeRepresents.Items.Add("sizearea")
        cmbSizeRepresents.Text = "sizeside"

        '---- load vector layers
        loadGeoVectorLayersInComboBox()

    End Sub

    ''' <summary>
    ''' Lets the user pick a vector layer, remembers where it came from, then appends the layer's
    ''' full feature name to cmbLay and selects it. Selecting changes cmbLay.Text, so
    ''' cmbLay_TextChanged (fillExtentBoxes and validateForm) runs before the explicit validateForm
    ''' below.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click

        Dim fd As ValbeLix

        Try
            fd = New ValbeLix
            fd.SetPath(AppGlobals.Settings.inputDialogPath)
            fd.Filter = AddressOf isVectorFileRasterSetter
            fd.ShowDialog()

            Dim eif As GeoFileItem
            eif = fd.GeoFileItem
            ' Nothing was chosen, so the list, settings and boxes stay as they were.
            If eif Is Nothing Then Exit Sub

            Dim fullLayerName As String = eif.FullFeatureName

            ' For a file geodatabase the whole FullFileName is kept as the next start path; for
            ' any other file only its directory is kept.
            If eif.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = eif.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(eif.FullFileName)
            End If

            Dim index As Int32

            ' The name is appended even if it is already listed, so picking the same layer twice
            ' adds it twice.
            index = cmbLay.Items.Add(fullLayerName)
            index = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index

            validateForm()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Open-dialog filter: accepts an item whose geometry is one of the four vector kinds. Or (not
    ''' OrElse) evaluates all four comparisons.
    ''' </summary>
    Private Function isVectorFileRasterSetter(ByVal fileItem As FileItem) As Boolean
        Return fileItem.GeoItem.GeoType = GeoType.Polygon _
        Or fileItem.GeoItem.GeoType = GeoType.Polyline _
        Or fileItem.GeoItem.GeoType = GeoType.Point _
        Or fileItem.GeoItem.GeoType = GeoType.Text
    End Function

    ''' <summary>
    ''' Save-dialog filter: only file geodatabase and shapefile targets can be chosen.
    ''' </summary>
    Private Function isVectorLayerFileSetter(ByVal fileItem As FileItem) As Boolean
        Return fileItem.GeoItem.FileType = GeoFileType.FileGDB _
       Or fileItem.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Builds the output target from the save dialog. For a geodatabase the layer name is joined to
    ''' the file with AppGlobals.LayerSign, for example database "out.gdb" and layer "tiles" give
    ''' "out.gdb" &amp; LayerSign &amp; "tiles". The result goes through
    ''' LayerService.BuildResultPath into txtResult, whose TextChanged handler also runs
    ''' validateForm.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click

        Dim fd As ValbeLix
        Dim chks As Boolean
        Dim ch_delate As Boolean

        Try
            fd = New ValbeLix
            fd.SetPath(AppGlobals.Settings.outputDialogPath)
            fd.Filter = AddressOf isVectorLayerFileSetter
            Dim eif As GeoFileItem = fd.Save()

            Dim fileName As String

            ' A feature layer is addressed as file, LayerSign, layer. Only a plain path is checked for
            ' writability, and only when it passes the ".shp" path check.
            If eif IsNot Nothing Then
                If eif.FileType = GeoFileType.FileGDB Then
                    fileName = eif.FullFileName & AppGlobals.LayerSign & eif.LayerName
                    AppGlobals.Settings.outputDialogPath = eif.FullFileName
                Else
                    fileName = eif.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(eif.FullFileName)
                End If
                ch_delate = PathValidator.IsValidPath(fileName, ".shp")

                If ch_delate = True Then
                    chks = LayerService.IsLayerFileValid(fileName)
                    If chks = False Then
                        MsgBox("Невозможно открыть файл слоя для записи: " & fileName)
                        fileName = String.Empty
                    End If
                End If
            Else
                ' A cancelled dialog still runs the empty name through BuildResultPath below.
                fileName = String.Empty
            End If

            Dim outputName As String
            outputName = LayerService.BuildResultPath(fileName)
            txtResult.Text = outputName

            validateForm()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' An empty output fails the first check in validateForm, so Finish stays disabled.
            txtResult.Text = String.Empty
            Exit Sub
        End Try


    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click

        ' The generator object is created before any box is parsed.
        Dim gm As New CYVOVOOutRun(True, "procrunning")
        Dim outputUri As String = txtResult.Text
        Dim usingLayer As Boolean = chkRefLayer.Checked
        Dim layer As String = cmbLay.Text

        Dim shape As String = cmbShape.Text
        Dim sizeRepresents As String = cmbSizeRepresents.Text
        Dim usingExtents As Boolean = opExtents.Checked
        Dim sizeX As Double
        ' Each box is parsed again. A non-numeric value ends the handler silently; validateForm
        ' normally keeps Finish disabled in that case.
        If IsNumeric(Trim(txtSizeX.Text)) Then
            sizeX = Convert.ToDouble(Trim(txtSizeX.Text))
        Else
            Exit Sub
        End If
        ' The orientation goes to the generator as one of two fixed strings, chosen by opFlat.
        Dim flat As String
        If opFlat.Checked = True Then
            flat = "Бок"
        Else
            flat = "Угол"
        End If

        Dim minX As Double
        If IsNumeric(Trim(txtMinX.Text)) Then
            minX = Convert.ToDouble(Trim(txtMinX.Text))
        Else
            Exit Sub
        End If

        Dim minY As Double
        If IsNumeric(Trim(txtMinY.Text)) Then
            minY = Convert.ToDouble(Trim(txtMinY.Text))
        Else
            Exit Sub
        End If
        Dim maxXd As Double
        Dim maxYd As Double
        ' In origin mode the max boxes hold column and row counts. CInt rounds half to even, so
        ' 2.5 gives 2 and 3.5 gives 4, and a value beyond the Int32 range makes it throw
        ' OverflowException. Extent mode uses the unrounded doubles.
        Dim maxX As Int32
        Dim maxY As Int32
        If IsNumeric(Trim(txtMaxX.Text)) Then
            maxXd = Convert.ToDouble(Trim(txtMaxX.Text))
            maxX = CInt(maxXd)
        Else
            Exit Sub
        End If
        If IsNumeric(Trim(txtMaxY.Text)) Then
            maxYd = Convert.ToDouble(Trim(txtMaxY.Text))
            maxY = CInt(maxYd)
        Else
            Exit Sub
        End If

        Dim result As Int32

        ' Extent mode passes the four corner coordinates. Origin mode passes the counts, with minX
        ' and minY as the origin.
        If usingExtents Then
            result = gm.CreateTilesExtent(outputUri, shape, sizeRepresents, sizeX, flat, usingLayer, layer, minX, minY, maxXd, maxYd)
        Else
            result = gm.CreateTilesOrigin(outputUri, shape, maxX, maxY, sizeRepresents, sizeX, flat, usingLayer, layer, minX, minY)
        End If

        ' Only a zero return counts as success and stores the output path; any other value clears
        ' ResultStore.ResultPath.
        If result = 0 Then
            ResultStore.SaveResultPath(outputUri)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "doneproc"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "errproc"
        End If
        ' The shared result dialog opens modally at the wizard's top-left corner, owned by the
        ' wizard's owner. Once it closes, the wizard closes and disposes itself.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' fillExtentBoxes writes into text boxes whose TextChanged handlers also call validateForm, so
    ''' one layer change validates several times.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        fillExtentBoxes()
        validateForm()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        validateForm()
    End Sub
    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, showing its message key and
    ''' disabling Finish. The order is: output path, tile size above zero, counts in origin mode,
    ''' then the reference-layer or coordinate checks. For example, size "0" shows dimensmessage
    ''' even if the layer is also missing. Only when every check passes is the message cleared and
    ''' Finish enabled.
    ''' </summary>
    Private Sub validateForm()
        Dim pathResult As String = txtResult.Text

        '- check output layer
        If Trim(pathResult).Length = 0 Then
            labMessage.Text = "needoutput"
            cmdFinish.Enabled = False
            Exit Sub
        End If


        If Not IsNumeric(Trim(txtSizeX.Text)) Then
            labMessage.Text = "dimensmessage"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Convert.ToDouble(Trim(txtSizeX.Text)) <= 0 Then
                labMessage.Text = "dimensmessage"
                cmdFinish.Enabled = False
                Exit Sub
            End If

        End If

        ' Counts must be positive. Extent mode accepts any numeric max, including zero.
        If opOrigin.Checked Then
            If Not IsNumeric(Trim(txtMaxX.Text)) Then
                labMessage.Text = "messNumCount32"
                cmdFinish.Enabled = False
                Exit Sub
            Else
                If Convert.ToDouble(Trim(txtMaxX.Text)) <= 0 Then
                    labMessage.Text = "messNumCount32"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If
            If Not IsNumeric(Trim(txtMaxY.Text)) Then
                labMessage.Text = "messNumCount34"
                cmdFinish.Enabled = False
                Exit Sub
            Else
                If Convert.ToDouble(Trim(txtMaxY.Text)) <= 0 Then
                    labMessage.Text = "messNumCount35"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If
        End If

        '- check input layer if it oper
        Dim pathInputLayer As String = cmbLay.Text

        ' With a reference layer the name must be non-empty and pass PathValidator with ".shp";
        ' its linear units are then shown. The coordinate boxes are not checked in this branch.
        If chkRefLayer.Checked Then

            If Trim(pathInputLayer).Length = 0 Then
                labMessage.Text = "needinput"
                cmdFinish.Enabled = False
                Exit Sub
            End If

            If Not PathValidator.IsValidPath(pathInputLayer, ".shp") Then

                labMessage.Text = "wronglayer"
                cmdFinish.Enabled = False
                Exit Sub
            Else
                Dim units As String = LayerService.GetLayerSrefLinearUnits(pathInputLayer)
                lblUnits.Text = units
            End If

        Else

            ' Without a reference layer the units label falls back to ".shp" unless a valid layer
            ' is named, in which case that layer's units are still shown.
            If Trim(pathInputLayer).Length = 0 Then
                lblUnits.Text = ".shp"
            Else
                If Not PathValidator.IsValidPath(pathInputLayer, ".shp") Then
                    lblUnits.Text = ".shp"
                Else
                    Dim units As String = LayerService.GetLayerSrefLinearUnits(pathInputLayer)
                    lblUnits.Text = units
                End If

            End If


            ' All four corners must be numeric. The first failure is reported, checked in the
            ' order minX, minY, maxX, maxY.
            If opExtents.Checked Then
                If Not IsNumeric(Trim(txtMinX.Text)) Then
                    labMessage.Text = "wrongextminx"
                    cmdFinish.Enabled = False
                    Exit Sub

                ElseIf Not IsNumeric(Trim(txtMinY.Text)) Then
                    labMessage.Text = "wrongextminy"
                    cmdFinish.Enabled = False
                    Exit Sub

                ElseIf Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = "wrongextmaxx"
                    cmdFinish.Enabled = False
                    Exit Sub

                ElseIf Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = "wrongextmaxy"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                ' In origin mode only the count boxes are checked here.
                If Not IsNumeric(Trim(txtMaxX.Text)) Then
                    labMessage.Text = "wrongoriginmaxx"
                    cmdFinish.Enabled = False
                    Exit Sub

                ElseIf Not IsNumeric(Trim(txtMaxY.Text)) Then
                    labMessage.Text = "wrongoriginmaxy"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub

    ''' <summary>
    ''' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to Count. A
    ''' Nothing or empty result adds no items. An exception is shown in a message box and the form
    ''' still opens.
    ''' </summary>
    Private Sub loadGeoVectorLayersInComboBox()
        '- new geo-type filter
        Dim lay As New Collection
        Dim laySize As Int32
        Try
            lay = LayerService.LoadLayers(geoTypes)

            If lay IsNot Nothing Then
                laySize = lay.Count
                If laySize > 0 Then
                    For i As Int32 = 1 To laySize
                        cmbLay.Items.Add(lay(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the key. The size box uses the filter with False, while the
    ''' coordinate boxes use it with True.
    ''' </summary>
    Private Sub txtSizeX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSizeX.KeyPress
        Dim txtB As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(txtB, c, False)
    End Sub

    Private Sub txtSizeX_TextChanged(sender As Object, e As EventArgs) Handles txtSizeX.TextChanged
        validateForm()
    End Sub

    Private Sub txtMaxX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtMaxY.KeyPress, txtMaxX.KeyPress
        Dim txtB As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' In origin mode the max boxes take counts, so only integer keys pass. The filter applies
        ' only to typing, which is why the mode switch resets these boxes to "0".
        If opOrigin.Checked Then
            e.Handled = NativeMethods.FilterIntegerKeyChar(txtB, c)
        Else
            e.Handled = NativeMethods.FilterKeyChar(txtB, c, True)
        End If
    End Sub

    Private Sub txtMaxX_TextChanged(sender As Object, e As EventArgs) Handles txtMaxY.TextChanged, txtMaxX.TextChanged
        validateForm()
    End Sub

    Private Sub txtMinX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtMinY.KeyPress, txtMinX.KeyPress
        Dim txtB As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(txtB, c, True)
    End Sub

    Private Sub txtMinX_TextChanged(sender As Object, e As EventArgs) Handles txtMinY.TextChanged, txtMinX.TextChanged
        validateForm()
    End Sub

    Private Sub cmbShape_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbShape.SelectedIndexChanged
        fillShapePicture()
        validateForm()
    End Sub

    Private Sub chkRefLayer_CheckedChanged(sender As Object, e As EventArgs) Handles chkRefLayer.CheckedChanged
        fillShapePicture()
        validateForm()
    End Sub

    ''' <summary>
    ''' Relabels the four boxes for the chosen mode. Origin mode resets the counts to "0", so once
    ''' output and size are valid, validateForm shows messNumCount32 until a positive count is
    ''' typed.
    ''' </summary>
    Private Sub opOrigin_opExtent_CheckedChanged(sender As Object, e As EventArgs) Handles opOrigin.CheckedChanged, opExtents.CheckedChanged
        If opExtents.Checked Then
            labMinX.Text = "Левая"
            labMinY.Text = "Нижняя"
            labMaxX.Text = "Правая"
            labMaxY.Text = "Верхняя"
        Else
            labMinX.Text = "epsilonXUnit"
            labMinY.Text = "epsilonYUnit"
            labMaxX.Text = "columnsXUnit"
            labMaxY.Text = "columnsYUnit"
            txtMaxX.Text = "0"
            txtMaxY.Text = "0"
        End If
        ' The boxes are refilled from the layer only when a reference layer is in use.
        If chkRefLayer.Checked Then
            fillExtentBoxes()
        End If
        validateForm()
    End Sub

    ''' <summary>
    ''' For a valid layer (non-empty and passing the ".shp" check) the boxes come from its extent; a
    ''' missing extent gives zeros. Extent mode copies all four corners. Origin mode copies only the
    ''' min corner as the origin, so an extent of 100, 200 to 500, 800 gives origin 100/200 and
    ''' keeps the counts. For an invalid layer, zeros are written, and origin mode again leaves the
    ''' counts alone.
    ''' </summary>
    Private Sub fillExtentBoxes()
        Dim layerName As String = cmbLay.Text
        Dim chks As Boolean = True
        If Trim(layerName).Length = 0 Then
            chks = False
        End If
        If chks = True Then
            chks = PathValidator.IsValidPath(layerName, ".shp")
        End If
        If chks = True Then
            '- фиксируем работающий слой
            Dim extent As Extent = LayerService.GetLayerExtent(layerName)
            If extent Is Nothing Then
                txtMinX.Text = "0"
                txtMinY.Text = "0"
                txtMaxX.Text = "0"
                txtMaxY.Text = "0"
            Else
                If opExtents.Checked Then
                    txtMinX.Text = extent.minX.ToString()
                    txtMinY.Text = extent.minY.ToString()
                    txtMaxX.Text = extent.maxX.ToString()
                    txtMaxY.Text = extent.maxY.ToString()
                Else
                    txtMinX.Text = extent.minX.ToString()
                    txtMinY.Text = extent.minY.ToString()
                End If
            End If
        Else
            If opOrigin.Checked Then
                txtMinX.Text = "0"
                txtMinY.Text = "0"
            Else
                txtMinX.Text = "0"
                txtMinY.Text = "0"
                txtMaxX.Text = "0"
                txtMaxY.Text = "0"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repaints squares and hexagons for the orientation but leaves the triangle image alone;
    ''' fillShapePicture, called from opPointy_CheckedChanged, also covers triangles.
    ''' </summary>
    Private Sub opFlat_CheckedChanged(sender As Object, e As EventArgs) Handles opFlat.CheckedChanged
        If cmbShape.Text = "sqtile" Then
            If opFlat.Checked Then
                picShape.Image = ButtonImages.sq_flat
            Else
                picShape.Image = ButtonImages.sq_pointy
            End If
        ElseIf cmbShape.Text = "hextile" Then
            If opFlat.Checked Then
                picShape.Image = ButtonImages.hex_flat
            Else
                picShape.Image = ButtonImages.hex_pointy
            End If
        End If
    End Sub

    Private Sub opPointy_CheckedChanged(sender As Object, e As EventArgs) Handles opPointy.CheckedChanged
        fillShapePicture()
    End Sub

    ''' <summary>
    ''' Any shape text other than "sqtile" or "hextile", including "tritile" or typed text, shows
    ''' the triangle image. Orientation matters only for squares and hexagons.
    ''' </summary>
    Private Sub fillShapePicture()
        If cmbShape.Text = "sqtile" Then
            If opFlat.Checked Then
                picShape.Image = ButtonImages.sq_flat
            Else
                picShape.Image = ButtonImages.sq_pointy
            End If
        ElseIf cmbShape.Text = "hextile" Then
            If opFlat.Checked Then
                picShape.Image = ButtonImages.hex_flat
            Else
                picShape.Image = ButtonImages.hex_pointy
            End If
        Else
            picShape.Image = ButtonImages.tile_triag
        End If
    End Sub

    Private Sub labMinX_Click(sender As Object, e As EventArgs) Handles labMinX.Click

    End Sub

    Private Sub labMinY_Click(sender As Object, e As EventArgs) Handles labMinY.Click

    End Sub

    Private Sub labMaxX_Click(sender As Object, e As EventArgs) Handles labMaxX.Click

    End Sub

    Private Sub labMaxY_Click(sender As Object, e As EventArgs) Handles labMaxY.Click

    End Sub

End Class
