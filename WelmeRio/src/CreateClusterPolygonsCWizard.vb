''' <summary>
''' Collects a point input layer, an output layer path and a tolerance, then runs a cluster-polygon
''' operation through GeoWiz and reports the outcome in the shared result dialog. The constructor
''' loads a help page and fills the input combo with point layers. The two browse buttons add or
''' propose paths and store the last-used locations in the application settings. Each change to the
''' input, output or tolerance text reruns IsFormComplete, which enables Finish only after every
''' check passes, so cmdFinish_Click converts the tolerance without checking it again.
''' </summary>
Public Class CreateClusterPolygonsCWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so this folder is ready when New builds
    ''' the help URL from it.
    ''' </summary>
    Dim helpFolder As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers; it holds only Point, matching what LayerFilter accepts
    ''' in the browse dialog.
    ''' </summary>
    Dim arrLayerTypes As List(Of GeoCore.GeoType)


    Public Sub New()
        InitializeComponent()
        Dim openHelpPage As String = App.StringTable.Lookup(26263) + helpFolder + App.StringTable.Lookup(48252)
        helpBrowser.Navigate(openHelpPage)
        arrLayerTypes = New List(Of GeoCore.GeoType)
        arrLayerTypes.Add(GeoCore.GeoType.Point)
        ' Initialize warning message and layer list
        labMessage.Text = ""
        ' Must come after arrLayerTypes is filled, since LoadLayers reads that list.
        FillInputData()

    End Sub

    ''' <summary>
    ''' Lets the user browse for a point layer, appends it to the combo and selects it.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            'Open file dialog

            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.inputDialogPath
            dlg.SetPath(path)
            ' LayerFilter keeps only items whose geometry is Point.
            dlg.Filter = AddressOf LayerFilter
            Dim res = dlg.ShowDialog()
            Dim geoFileItem = dlg.GeoFileItem
            ' A cancelled dialog yields Nothing, and the combo and saved path stay unchanged.
            If geoFileItem Is Nothing Then
                Exit Sub
            End If
            Dim fl = geoFileItem.FullFeatureName
            ' A FileGDB is stored by its own full name, while other formats store their containing
            ' folder, so the next dialog reopens at that place.
            If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If
            ' The new item is appended at the end, so Count - 1 is its index, and selecting it
            ' makes it the combo text.
            Dim idxNewLayer = cmbLay.Items.Add(fl)
            idxNewLayer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idxNewLayer
            IsFormComplete()
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Function LayerFilter(fileItem As GeoCore.Tools.FileItem) As Boolean

        Return fileItem.GeoItem.GeoType = GeoCore.GeoType.Point
    End Function

    ''' <summary>
    ''' Accepts only FileGDB or Shapefile items as output targets.
    ''' </summary>
    Private Function OutputLayerFilter(fileItem As GeoCore.Tools.FileItem) As Boolean

        Return CBool(fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or fileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An input layer is required before choosing an output, and the method stops here
            ' without opening the dialog.
            If cmbLay.Text = String.Empty Then
                MsgBox("Select or enter input layer", MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            'Open file dialog

            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim path As String = App.AppGlobals.Settings.outputDialogPath
            dlg.SetPath(path)
            dlg.Filter = AddressOf OutputLayerFilter
            ' Save returns Nothing when the user cancels, which leaves res empty.
            Dim geoFileItem = dlg.Save

            Dim res As String
            If geoFileItem IsNot Nothing Then
                Dim fileExist As Boolean
                Dim ovFlag As Boolean

                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then


                    ' Vector output is addressed as container plus layer, e.g. "out.gpkg" and
                    ' "clusters" give "out.gpkg\clusters".
                    res = String.Concat(geoFileItem.FullFileName, App.AppGlobals.LayerSign, geoFileItem.LayerName)
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    ' A shapefile is addressed by its file path alone, with no layer part.
                    res = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If
                Dim validationText As String = App.StringTable.Lookup(1586)
                ' Existence is checked only when the path passes validation, and a path that fails
                ' IsLayerFileValid is blanked after a message.
                ovFlag = App.PathValidator.IsValidPath(res, validationText)
                If ovFlag Then
                    fileExist = App.LayerService.IsLayerFileValid(res)
                    If Not fileExist Then
                        MsgBox("Incorrect output path: " & res)
                        res = String.Empty

                    End If
                End If

            Else
                res = String.Empty
            End If

            ' An empty res is also passed on, and whatever BuildResultPath returns becomes the
            ' output text.
            Dim proposedName As String = App.LayerService.BuildResultPath(res)
            ' Setting the text raises txtResult_TextChanged, which reruns IsFormComplete, so the
            ' explicit call below repeats that check.
            txtResult.Text = proposedName
            IsFormComplete()
        Catch ex As Exception
            Dim res = MsgBox(ex.Message)
            ' Clearing the output on error leaves Finish disabled through the blank-output check.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim GeoWiz As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim layerIn As String = Me.cmbLay.Text
        Dim layerOut As String = Me.txtResult.Text
        Dim strQuery As String = ""

        ' CheckLayerSelection writes its message into strQuery, and when it fails that message is
        ' shown and the wizard closes without running.
        If Not App.InputValidator.CheckLayerSelection(layerIn, strQuery, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = strQuery
            App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim res = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If


        Dim tolerance As Double
        Dim numOfPts As Integer
        Dim typeAlg As String
        tolerance = Convert.ToDouble(Me.txtTolerance.Text)
        ' Any state other than Convex or ConcaveA, including neither option checked, falls through
        ' to ConvexClip.
        If (Me.opConvex.Checked) Then
            typeAlg = "Convex"
        ElseIf (Me.opConcaveA.Checked) Then
            typeAlg = "ConcaveA"
        Else
            typeAlg = "ConvexClip"
        End If

        numOfPts = GeoWiz.PointsToClusterPolygonsC(layerIn, layerOut, tolerance, typeAlg)
        ' A zero return saves layerOut as the result path with message 19852, while any other
        ' count clears ResultPath and shows message 45502.
        If (numOfPts = 0) Then
            App.ResultStore.SaveResultPath(layerOut)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The dialog opens at the wizard's top-left corner and shares its owner, so it takes the
        ' wizard's place.
        App.AppContext.MainForms.ResultDialog.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim rs = App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing in the combo and selecting an item both change its text, so this handler covers both
    ''' cases.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        IsFormComplete()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        IsFormComplete()
    End Sub

    ''' <summary>
    ''' Runs the checks in order, and the first one that fails sets its message, disables Finish and
    ''' stops. For example, input "pts.shp" with an empty output gives message 45796, and a
    ''' tolerance of "0" or "-2" gives 48169. Only the input path goes through PathValidator, while
    ''' the output is only checked for being blank.
    ''' </summary>
    Private Sub IsFormComplete()
        Dim inLayer As String = cmbLay.Text

        If (Trim(inLayer).Length = 0) Then
            labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim outLayer As String = txtResult.Text
        Dim validationText As String = App.StringTable.Lookup(1586)
        If (Not App.PathValidator.IsValidPath(inLayer, validationText)) Then
            labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(outLayer).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Units are looked up only after both paths are present, so lblUnits keeps its old text
        ' while either one is missing.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inLayer)

        Dim toleranceVal As Double
        If Not (IsNumeric(Trim(txtTolerance.Text))) Then
            labMessage.Text = App.StringTable.Lookup(48169)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            toleranceVal = Convert.ToDouble(Trim(txtTolerance.Text))
            If (toleranceVal <= 0.0) Then
                labMessage.Text = App.StringTable.Lookup(48169)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub


    Private Sub FillInputData()
        ' Collection indexes start at 1, hence the loop from 1 to Count, and a Nothing or empty
        ' result adds no items.
        Dim arrLayNames As New Collection
        Try
            arrLayNames = App.LayerService.LoadLayers(arrLayerTypes)
            If Not arrLayNames Is Nothing Then

                If (arrLayNames.Count > 0) Then
                    Dim countLay As Integer = arrLayNames.Count
                    For i = 1 To countLay
                        Dim idx = cmbLay.Items.Add(arrLayNames.Item(i))
                    Next

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim senderTextBox = DirectCast(sender, TextBox)
        ' Setting Handled to True stops the character from being inserted, so FilterKeyChar
        ' decides which keys reach the box.
        e.Handled = App.NativeMethods.FilterKeyChar(senderTextBox, e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged

        ' A tolerance edit can change whether Finish is enabled, so the whole form is checked
        ' again.
        IsFormComplete()
    End Sub
End Class
