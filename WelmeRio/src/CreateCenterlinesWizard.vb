' Collects the settings for a centerline run on a polygon layer and passes them to CYVOVOOutRun.
' The constructor loads polygon layers into cmbLay and points the help browser at a local page.
' Two file buttons let the user add an input layer or choose an output location, and they remember
' the chosen folders in AppGlobals.Settings. Each edit to the layers, area boxes or inside/outside
' options reruns checkButtonStatus, which decides whether cmdFinish is enabled. cmdFinish_Click
' reads the form, runs the analysis, records the output path on success and shows the shared
' ResultDialog before closing the wizard.
Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class CreateCenterlinesWizard

    ''' <summary>
    ''' The field initializer runs before the constructor body, so the help URL built in New can
    ''' already use this path.
    ''' </summary>
    Private csHelpPath As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' These geometry types are passed to LayerService.LoadLayers. New adds only POLYGON.
    ''' </summary>
    Private anReqGeom As List(Of GeoCore.GeoType)

    Sub New()
        ' This must run first, because the lines after it use helpBrowser, labMessage and cmbLay.
        Me.InitializeComponent()
        Dim urlHelp As String = "file:///" & csHelpPath & StringTable.Lookup(95443)
        helpBrowser.Navigate(urlHelp)

        anReqGeom = New List(Of GeoCore.GeoType)
        anReqGeom.Add(GeoCore.GeoType.POLYGON)

        Me.labMessage.Text = ""
        Me.LoadInputLayers()
    End Sub

    ''' <summary>
    ''' Lets the user add an input layer from disk. ReqType limits the file dialog to polygon items.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim dlgSelectFile As ValbeLix = New ValbeLix
            Dim startPath As String = AppGlobals.Settings.inputDialogPath
            dlgSelectFile.SetPath(startPath)
            dlgSelectFile.Filter = AddressOf ReqType
            dlgSelectFile.ShowDialog()
            Dim file As GeoFileItem = dlgSelectFile.GeoFileItem

            ' When the dialog returns no item, the combo and the saved dialog path stay unchanged.
            If file Is Nothing Then
                Exit Sub
            End If

            Dim layerName As String = file.FullFeatureName

            ' For a file geodatabase, the geodatabase path itself is remembered. For other types,
            ' the containing directory is remembered.
            If file.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = file.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(file.FullFileName)
            End If

            ' The layer is appended and selected, then the form is revalidated explicitly.
            cmbLay.Items.Add(layerName)
            Dim itemIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = itemIndex
            checkButtonStatus()

        Catch myError As Exception
            MsgBox(myError.Message)
        End Try
    End Sub

    Private Function ReqType(ByVal file As FileItem) As Boolean
        Return (file.GeoItem.GeoType = GeoCore.GeoType.POLYGON)
    End Function

    ''' <summary>
    ''' Accepts only file geodatabase or shapefile targets for the output dialog.
    ''' </summary>
    Private Function ReqDataLayerType(ByVal file As FileItem) As Boolean
        Return file.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or file.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdOutParamFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be chosen before an output can be picked.
            If Me.cmbLay.Text = String.Empty Then
                Dim rep As MsgBoxResult = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim dlgSelectFile As ValbeLix = New ValbeLix
            Dim startPath As String = AppGlobals.Settings.outputDialogPath
            dlgSelectFile.SetPath(startPath)
            dlgSelectFile.Filter = AddressOf ReqDataLayerType
            Dim file As GeoFileItem = dlgSelectFile.Save()
            Dim newPath As String
            If Not file Is Nothing Then

                ' Inside a geodatabase, the layer name is appended to the container path. For
                ' example, C:\data\a.gdb with layer roads gives C:\data\a.gdb\roads.
                If file.FileType = GeoCore.GeoFileType.FileGDB Then
                    newPath = file.FullFileName & "\" & file.LayerName
                    AppGlobals.Settings.outputDialogPath = file.FullFileName
                Else
                    newPath = file.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(file.FullFileName)
                End If

                ' Only a path that passes this check is then tested by IsLayerFileValid. A failing
                ' test shows a message and empties the path.
                Dim fileNotExists As Boolean = PathValidator.IsValidPath(newPath, StringTable.Lookup(1586))
                If fileNotExists Then
                    Dim fileOpen As Boolean = LayerService.IsLayerFileValid(newPath)
                    If Not fileOpen Then
                        MsgBox(StringTable.Lookup(45431) & newPath)
                        newPath = String.Empty
                    End If
                End If
            Else
                newPath = String.Empty
            End If
            ' BuildResultPath is still called with an empty path after a cancel or a rejected
            ' file.
            Dim layerName As String = LayerService.BuildResultPath(newPath)
            Me.txtResult.Text = layerName

            checkButtonStatus()
        Catch myError As Exception
            Dim rep As MsgBoxResult = MsgBox(myError.Message)
            ' Clearing the box raises txtResult_TextChanged when the text actually changes, which
            ' disables Finish again.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the analysis with the current form values, shows the result dialog, then closes and
    ''' disposes the wizard.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim runAnalysis As CYVOVOOutRun
        runAnalysis = New CYVOVOOutRun(True)
        runAnalysis.LogFileName = StringTable.Lookup(23134)

        Dim layInLayer As String = Me.cmbLay.Text

        Dim layOutLayer As String = Me.txtResult.Text

        ' Non-numeric text leaves the area at 0. checkButtonStatus, however, keeps Finish disabled
        ' unless both boxes hold numbers greater than zero.
        Dim minArea As Double = 0
        If IsNumeric(Trim(Me.txtMin.Text)) Then
            minArea = Trim(Me.txtMin.Text)
        End If

        Dim maxArea As Double = 0
        If IsNumeric(Trim(Me.txtMax.Text)) Then
            maxArea = Trim(Me.txtMax.Text)
        End If

        ' The analysis receives "2" when opOut is checked and "1" otherwise.
        Dim sInOut As String
        If Me.opOut.Checked Then
            sInOut = "2"
        Else
            sInOut = "1"
        End If

        Dim allLyrs As Boolean = Me.chkSingle.Checked

        Dim runResult As Integer = runAnalysis.CreateCenterlines(layInLayer, layOutLayer, sInOut, maxArea, minArea, allLyrs)

        ' A return of 0 is treated as success. Only then is the output path stored. Any other
        ' value clears ResultStore.ResultPath.
        If runResult = 0 Then
            ResultStore.SaveResultPath(layOutLayer)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The result dialog opens at the wizard's top-left corner with the same owner. The wizard
        ' closes only after that modal dialog returns.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        checkButtonStatus()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        checkButtonStatus()
    End Sub


    ''' <summary>
    ''' Checks the form in a fixed order: input text, input path, output text, maximum, then
    ''' minimum. It stops at the first failure, shows that failure's message and disables Finish.
    ''' Finish is enabled only after every check passes.
    ''' </summary>
    Private Sub checkButtonStatus()
        Dim layname As String
        layname = Me.cmbLay.Text
        If Trim(layname).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        ' Units are read from the layer only when its path passes validation. Both unit labels
        ' then show the same text.
        Dim checklayer As Boolean = PathValidator.IsValidPath(layname, StringTable.Lookup(1586))
        If checklayer Then
            Me.lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layname)
        Else
            Me.labMessage.Text = StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        Me.lblUnits1.Text = Me.lblUnits.Text

        Dim outLayerName As String = Me.txtResult.Text
        If Trim(outLayerName).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Maximum must be numeric and above zero. For example, "0" or "x" shows the same message
        ' and disables Finish.
        If IsNumeric(Trim(Me.txtMax.Text)) Then
            If Trim(Me.txtMax.Text) <= 0 Then
                Me.labMessage.Text = StringTable.Lookup(49630)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            Me.labMessage.Text = StringTable.Lookup(49630)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If IsNumeric(Trim(Me.txtMin.Text)) Then
            If Trim(Me.txtMin.Text) <= 0 Then
                Me.labMessage.Text = StringTable.Lookup(95374)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            Me.labMessage.Text = StringTable.Lookup(95374)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' chkSingle is available only with opIn. Switching to opOut also unchecks it, so cmdFinish
        ' passes False.
        If Me.opIn.Checked Then
            Me.chkSingle.Enabled = True
        Else
            Me.chkSingle.Checked = False
            Me.chkSingle.Enabled = False
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    Private Sub cmbGeoParFld_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub cmbGeoParFld_TextChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub cmbLayer_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        checkButtonStatus()
    End Sub

    Private Sub txtOutLayer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        checkButtonStatus()
    End Sub

    ''' <summary>
    ''' Fills cmbLay with the polygon layers returned by LayerService. An empty or Nothing result
    ''' leaves the combo as it is.
    ''' </summary>
    Private Sub LoadInputLayers()
        Dim ldbInputLayers As New Collection
        Try
            ldbInputLayers = LayerService.LoadLayers(Me.anReqGeom)
            If ldbInputLayers Is Nothing Then
                Exit Sub
            End If
            If ldbInputLayers.Count = 0 Then
                Exit Sub
            End If
            ' A VB Collection is indexed from 1, so the loop runs from 1 to Count inclusive.
            Dim i As Integer = 1
            While i <= ldbInputLayers.Count
                Dim layer As Object = ldbInputLayers(i)
                Me.cmbLay.Items.Add(layer)
                i = i + 1
            End While
        Catch myError As Exception
            MsgBox(myError.Message)
        End Try
    End Sub


    Private Sub txtMin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMin.KeyPress, txtMax.KeyPress
        Dim chBox As TextBox = CType(sender, TextBox)
        Dim eChar As Char = e.KeyChar
        ' Setting Handled to True suppresses the key. The same filter serves both area boxes.
        e.Handled = NativeMethods.FilterKeyChar(chBox, eChar, False)
    End Sub

    Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged, txtMax.TextChanged
        checkButtonStatus()
    End Sub

    Private Sub opIn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opIn.CheckedChanged
        checkButtonStatus()
    End Sub

    Private Sub opOut_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opOut.CheckedChanged
        checkButtonStatus()
    End Sub

End Class
