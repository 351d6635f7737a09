' A wizard form that takes a point, polyline, polygon or multipoint input layer, a floating-point
' field from that layer and an output FileGDB or shapefile location, then runs ShapeToShapeZ on
' them. The constructor loads the help page and fills the layer list. Changing the layer text
' refills the field list. CheckEnableOk runs after each change to the layer, field or result text,
' and it alone decides whether Finish is enabled. Finish runs the conversion, shows the shared
' ResultDialog and closes the wizard, while both browse handlers store the last folder used in
' AppGlobals.Settings.
Imports App

Public Class ShapesToShapesZWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this path is already set when the
    ''' help URL is built.
    ''' </summary>
    Private hlpFilename As String = App.AppContext.Workspace.Info.DirectoryPath + StringTable.Lookup(44614)
    ''' <summary>
    ''' The same four geometry types accepted by GeomForInputLayer; LoadLayers uses this list to
    ''' choose which layers to offer.
    ''' </summary>
    Private fld_GeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()
        InitializeComponent()
        ' The help file path is placed between two string-table fragments to form the URL given to
        ' the browser.
        Dim helpStr As String = StringTable.Lookup(26263) + hlpFilename + StringTable.Lookup(57165)
        helpBrowser.Navigate(helpStr)

        fld_GeoTypes = New List(Of GeoCore.GeoType)
        fld_GeoTypes.Add(GeoCore.GeoType.Point)
        fld_GeoTypes.Add(GeoCore.GeoType.Polyline)
        fld_GeoTypes.Add(GeoCore.GeoType.Polygon)
        fld_GeoTypes.Add(GeoCore.GeoType.Multipoint)

        labMessage.Text = ""

        FillInputLayers()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dlg As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix()
            Dim sPath As String
            sPath = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(sPath)
            dlg.Filter = AddressOf GeomForInputLayer
            dlg.ShowDialog()

            Dim gfi As GeoCore.GeoFileItem = dlg.GeoFileItem
            If gfi Is Nothing Then Exit Sub
            Dim LayerName As String = gfi.FullFeatureName
            ' A FileGDB path is itself the container to reopen, so it is stored as is; for other
            ' files only the parent directory is kept.
            If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
            End If

            Dim ind As Integer
            ind = cmbLay.Items.Add(LayerName)
            Dim ind0 As Integer = cmbLay.Items.Count - 1
            ' The new name was appended at the end, so Count - 1 selects it. When the text
            ' differs, this raises cmbLay_TextChanged, which refills the fields and rechecks the
            ' form.
            cmbLay.SelectedIndex = ind0

            'prepare for OK
            CheckEnableOk()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Function GeomForInputLayer(fi As GeoCore.Tools.FileItem) As Boolean
        ' Or does not short-circuit, so all four comparisons run; the item passes if it matches
        ' any one of them.
        GeomForInputLayer = (fi.GeoItem.GeoType = GeoCore.GeoType.Point) Or
                          (fi.GeoItem.GeoType = GeoCore.GeoType.Polyline) Or
                          (fi.GeoItem.GeoType = GeoCore.GeoType.Polygon) Or
                          (fi.GeoItem.GeoType = GeoCore.GeoType.Multipoint)

    End Function
    Private Function FileForResult(fi As GeoCore.Tools.FileItem) As Boolean
        ' Only FileGDB and shapefile targets are offered for the result.
        FileForResult = (fi.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or
                        (fi.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox("Select the input layer first.", MsgBoxStyle.OkOnly, "No input layer")
                Exit Sub
            End If

            'Get geofile
            Dim dlg As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix()
            Dim sPath As String
            sPath = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(sPath)

            dlg.Filter = AddressOf FileForResult

            Dim gfi As GeoCore.GeoFileItem = dlg.Save()

            Dim outlay As String
            Dim fexists As Boolean = False
            Dim fok As Boolean = False

            If gfi IsNot Nothing Then

                If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' A geodatabase layer is addressed as container plus layer name, e.g.
                    ' C:\data\a.gdb with layer roads gives C:\data\a.gdb\roads.
                    outlay = gfi.FullFileName + "\" + gfi.LayerName


                    AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                Else
                    outlay = gfi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
                End If

                ' Only a target that already exists is checked with IsLayerFileValid; one that
                ' fails is dropped to an empty string.
                fexists = PathValidator.IsValidPath(outlay, StringTable.Lookup(1586))

                If fexists = True Then
                    fok = LayerService.IsLayerFileValid(outlay)
                    If fok = False Then
                        MsgBox(StringTable.Lookup(45431) + outlay)
                        outlay = String.Empty
                    End If
                End If

            Else
                outlay = String.Empty
            End If

            ' A cancelled dialog or a rejected target reaches BuildResultPath as an empty string.
            ' Setting txtResult raises its TextChanged handler as well as the direct CheckEnableOk
            ' call.
            Dim layerForResult As String = LayerService.BuildResultPath(outlay)
            txtResult.Text = layerForResult
            CheckEnableOk()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' An empty result text keeps Finish disabled through CheckEnableOk.
            txtResult.Text = String.Empty

        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim obj As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim inputLayer As String = cmbLay.Text
        Dim resultLayer As String = txtResult.Text
        Dim zName As String = cmbZ.Text
        Dim haveM As Boolean = chkM.Checked
        Dim ret As Integer = obj.ShapeToShapeZ(inputLayer, resultLayer, zName, haveM)
        ' Only a return of 0 counts as success; any other value shows the failure text and resets
        ' the stored result path.
        If ret = 0 Then
            'have res, show right layer
            ResultStore.SaveResultPath(resultLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Operation result:"
        Else
            ResultStore.ResultPath = "" 'default
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' Manual positioning with the wizard's Left and Top opens the result dialog over the
        ' wizard's top-left corner. Giving it the wizard's owner keeps it attached to that window,
        ' not to the wizard about to close.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' Reached only after the modal result dialog is dismissed.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The field list depends on the layer, so it is rebuilt first. FillZField clears the field
    ''' choice, so the form must then be revalidated.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        FillZField()
        CheckEnableOk()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckEnableOk()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: input not blank, input exists, output not blank, field
    ''' chosen, field type "Real". The first failure sets the message and disables Finish, and only
    ''' a full pass enables it.
    ''' </summary>
    Private Sub CheckEnableOk()
        Dim lay As String = cmbLay.Text
        If Trim(lay).Length = 0 Then
            labMessage.Text = "Input layer must be not empty."
            cmdFinish.Enabled = False
            Exit Sub
        Else
            Dim inputLayerOK = PathValidator.IsValidPath(lay, StringTable.Lookup(1586))
            If inputLayerOK = False Then
                labMessage.Text = "Input layer not exists."
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Dim res As String = txtResult.Text
        If Trim(res).Length = 0 Then
            labMessage.Text = "Output result file must be not empty."
            cmdFinish.Enabled = False

            Exit Sub
        End If

        If cmbZ.Text.Length = 0 Then
            labMessage.Text = "You need to select field first."
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Always true here, because an empty field name already exited above.
        If cmbZ.Text.Length > 0 Then
            ' The type name must equal "Real" exactly, so any other type name, such as an integer
            ' type, is rejected.
            Dim resultAttributeTypeCorrect = FieldService.GetFieldTypeName(lay, cmbZ.Text, 0, 0) = "Real"
            If resultAttributeTypeCorrect = False Then
                labMessage.Text = "Field must be have floating type."
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    Private Sub cmbZ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZ.SelectedIndexChanged

    End Sub

    Private Sub txtElevation_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmbZ_TextChanged(sender As Object, e As EventArgs) Handles cmbZ.TextChanged
        CheckEnableOk()
    End Sub

    Private Sub txtM_TextChanged(sender As Object, e As EventArgs)
        CheckEnableOk()
    End Sub

    Private Sub FillInputLayers()
        ' Collection is 1-based, hence the loop from 1 To Count.
        Dim layers As New Collection()
        Try
            layers = LayerService.LoadLayers(fld_GeoTypes)
            'form collection
            If Not layers Is Nothing Then
                If layers.Count > 0 Then
                    Dim i As Integer
                    For i = 1 To layers.Count
                        Dim ind As Integer
                        ind = cmbLay.Items.Add(layers.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FillZField()
        Dim lay As String = cmbLay.Text
        ' With no layer text, the current field list is left untouched.
        If lay.Length = 0 Then
            Exit Sub
        End If

        'clear
        cmbZ.Items.Clear()
        ' Clearing the text raises cmbZ_TextChanged, so validation runs again while the list is
        ' empty.
        cmbZ.Text = ""

        Dim resultAttributes As List(Of String) = FieldService.GetFieldNamesList(lay, StringTable.Lookup(8183), False)

        ' A Nothing result leaves the field list empty, so Finish stays disabled until a field is
        ' typed or chosen.
        If resultAttributes Is Nothing Then Exit Sub

        For Each s As String In resultAttributes
            cmbZ.Items.Add(s)
        Next
    End Sub



End Class
