' Provides a wizard form that gathers what is needed to eliminate small or thin polygons and then
' runs the elimination. The user picks an input polygon layer from the loaded layers or a file
' browser, and an output path from a save dialog. The user also picks a selection mode (attribute
' query, thickness threshold or circularity threshold) and a merge method. The selection must be
' counted before it can run, and that count is kept in labSelected. Almost every control change
' calls EnableCmdFinish, which reads the combo, the result box and labSelected to decide whether
' Finish is enabled. cmdFinish_Click maps the checked radio buttons to GeoConst names, calls
' EliminateX, reports in the shared ResultDialog and closes the wizard.
Imports GeoCore.Tools
Imports GeoCore
Imports AlneRix
Imports App

''' <summary>
''' Wizard that collects the input polygon layer, how the polygons to remove are picked, how they
''' are merged, and the output path, then hands them to CYVOVOOutRun.EliminateX. Finish is enabled
''' only while EnableCmdFinish passes every check.
''' </summary>
Public Class EliminatePolygonsWizard

    ''' <summary>
    ''' Field initializers run before the constructor body, so App.AppContext.Workspace must already
    ''' be set when this form is created. The full path is passed to the help page as its query
    ''' string.
    ''' </summary>
    Dim gHelpHtml As String = App.AppContext.Workspace.Info.DirectoryPath & "\help\QWizHelpElimPolygon.html"
    ''' <summary>
    ''' Geometry types used to filter the layers listed in cmbLay; the constructor adds Polygon and
    ''' nothing else.
    ''' </summary>
    Dim gGeoTypes As List(Of GeoType)


#Region "Form"


    ''' <summary>
    ''' InitializeComponent must run first so that helpBrowser, labMessage and cmbLay exist.
    ''' gGeoTypes must be filled before FillLayerCombo reads it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim mUrl As String = "res\web\help.html?"
        Dim myParam As String = gHelpHtml
        ' Loads the relative help page with the help file path appended after "?", so the page
        ' receives that path as its query text.
        helpBrowser.Navigate(mUrl & myParam)
        Me.gGeoTypes = New List(Of GeoType)()

        Me.gGeoTypes.Add(GeoType.Polygon)
        Me.labMessage.Text = ""
        FillLayerCombo()
    End Sub


#End Region

#Region "Buttons"
    ''' <summary>
    ''' Browses for a polygon layer and appends its feature name to cmbLay. Selecting the new entry
    ''' changes the combo text, so cmbLay_TextChanged refills the field list and re-runs the Finish
    ''' check. Items.Add does not check for duplicates, so picking the same layer twice adds a
    ''' second entry.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim geoItem As GeoFileItem
            Dim fileDialog As New ValbeLix
            Dim f As String = AppGlobals.Settings.inputDialogPath

            fileDialog.SetPath(f)
            ' The dialog calls this delegate for each item, so only items whose geometry type is
            ' Polygon are offered.
            fileDialog.Filter = AddressOf IsPolygonFile
            fileDialog.ShowDialog()
            geoItem = fileDialog.GeoFileItem

            ' A cancelled dialog leaves GeoFileItem as Nothing, and the wizard stays unchanged.
            If geoItem Is Nothing Then
                Return
            End If

            Dim fn As String = geoItem.FullFeatureName


            ' For a GeoPackage the file itself is remembered, so the next browse opens inside that
            ' package. Other formats remember their folder.
            If geoItem.FileType = GeoFileType.GeoPackage Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else

                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)

            End If


            Me.cmbLay.Items.Add(fn)

            Dim lastPos As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = lastPos


            Call EnableCmdFinish()

        Catch ex As Exception
            ' Any failure while browsing is shown as a message. The combo is only changed if Add
            ' was reached.
            MsgBox(ex.Message)

        End Try

    End Sub
    Private Function IsPolygonFile(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoType.Polygon
    End Function
    Private Function IsVectorFile(ByVal item As FileItem) As Boolean
        ' Or evaluates both comparisons; the result is True for GeoPackage or Shapefile items
        ' only.
        Return item.GeoItem.FileType = GeoFileType.GeoPackage Or item.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' Chooses the output layer. It refuses to start until an input layer is named. Each outcome
    ''' ends with txtResult being set, and that change fires txtResult_TextChanged and so the Finish
    ''' check.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            Dim mytest As String = Me.cmbLay.Text
            If mytest = String.Empty Then
                Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_SelectInputLayer, , My.Resources.ResourceCYVOVO.Str_Information)

                Return
            End If

            Dim layerName As String
            Dim p As Boolean
            ' res starts True, so a name that fails IsValidPath skips the overwrite check and is
            ' kept as it is.
            Dim res As Boolean = True
            Dim geoItem As GeoFileItem

            Dim fileDialog As New ValbeLix
            Dim startup As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(startup)
            fileDialog.Filter = AddressOf IsVectorFile
            geoItem = fileDialog.Save()

            If Not geoItem Is Nothing Then
                If geoItem.FileType = GeoFileType.GeoPackage Then
                    ' A GeoPackage output is addressed as file plus layer: "out.gpkg", LayerSign
                    ' and "parcels" are joined into one string.
                    layerName = geoItem.FullFileName & AppGlobals.LayerSign & geoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    layerName = geoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoItem.FullFileName)

                End If
                p = PathValidator.IsValidPath(layerName, ModDataFod.gAcceptedVectorExtensions)
                If p Then
                    ' A False result means the layer cannot be overwritten; the name is blanked
                    ' after the message.
                    res = LayerService.IsLayerFileValid(layerName)
                    If res = False Then
                        Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_CannotOverwrite + " " + layerName)

                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' Runs for a cancelled dialog, a refused overwrite or an accepted name alike, so
            ' BuildResultPath may receive an empty string.
            Dim mn As String = LayerService.BuildResultPath(layerName)
            Me.txtResult.Text = mn


            Call EnableCmdFinish()

        Catch myException As Exception
            Dim myResult As MsgBoxResult = MsgBox(myException.Message)
            ' On any error the output box is emptied, which disables Finish through its
            ' TextChanged handler.
            Me.txtResult.Text = String.Empty

        End Try

    End Sub

    ''' <summary>
    ''' Runs the elimination. The steps are: validate the input, pick the selection mode and
    ''' threshold, pick the merge method and field, call EliminateX, then report and close.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        ' NameOf yields the identifier text "Str_EliminateX", not the localized resource value.
        Dim eg As New CYVOVOOutRun(True, NameOf(My.Resources.ResourceCYVOVO.Str_EliminateX))


        Dim inputLayer As String = Me.cmbLay.Text

        Dim outputLayer As String = Me.txtResult.Text

        Dim errorFileName As String = ""
        ' On failure, CheckLayerSelection leaves its message in errorFileName. The wizard shows it
        ' in the result dialog and then closes and disposes itself instead of letting the user
        ' retry.
        Dim res As Boolean = InputValidator.CheckLayerSelection(inputLayer, errorFileName, "")
        If res Then
        Else
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorFileName
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If

        Dim decideBy As String
        Dim ratio As Double

        If Me.opAttribute.Checked Then
            decideBy = GeoConst.EliminateByAttribute
            ratio = 0
        ElseIf Me.opThickness.Checked Then
            decideBy = GeoConst.EliminateByThickness
            ratio = Convert.ToDouble(Me.txtRatio.Text)
        ElseIf Me.opCircularity.Checked Then
            decideBy = GeoConst.EliminateByCircularity
            ratio = Convert.ToDouble(Me.txtRatio.Text)

        Else
            ' With no selection mode checked, nothing runs and the wizard stays open.
            Return
        End If

        Dim field As String = String.Empty
        Dim eliminateMethod As String
        ' opLongest and opField map to the same engine name, so the two differ only in whether a
        ' non-empty field is sent.
        If Me.opLargest.Checked Then
            eliminateMethod = GeoConst.EliminateByArea
        ElseIf Me.opLongest.Checked Then
            eliminateMethod = GeoConst.EliminateByLongestBorder
        ElseIf Me.opField.Checked Then
            eliminateMethod = GeoConst.EliminateByField
            ' This repeats EnableCmdFinish's field check, because the field combo can be cleared
            ' after Finish was enabled.
            If Me.cmbFields.SelectedIndex < 0 Then
                MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_FieldRequired, , My.Resources.ResourceCYVOVO.Str_Information)

                Return
            End If
            field = Me.cmbFields.Text
        Else
            Return
        End If

        ' Only attribute mode sends the trimmed expression; the threshold modes send an empty
        ' query.
        Dim query As String = ""
        If decideBy = GeoConst.EliminateByAttribute Then
            query = Trim(txtExpression.Text)
        End If
        Dim nFeat As Integer = eg.EliminateX(inputLayer, outputLayer, decideBy, eliminateMethod, query, ratio, field)

        ' Here a return value of 0 is treated as success: the output path is stored for later use
        ' and the success text is shown. Any other value clears the stored path.
        If nFeat = 0 Then
            ResultStore.SaveResultPath(outputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ResourceCYVOVO.Str_SuccessfulOperation_result_empty
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ResourceCYVOVO.Str_OperationFailed
        End If
        ' The shared result dialog is placed at the wizard's top-left corner and given the
        ' wizard's owner, then shown modally before the wizard is disposed.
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

#End Region


#Region "Combos"

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Fires when the user types and when an item is selected. Refilling the field list clears
    ''' cmbFields first, so in field mode Finish stays disabled until a field is chosen again.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged


        Me.FillFieldCombo()
        Me.EnableCmdFinish()

    End Sub
#End Region


#Region "Textbox"
    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Call EnableCmdFinish()
    End Sub
#End Region


#Region "Functions"
    ''' <summary>
    ''' Checks run in a fixed order, and the first failure writes its message and disables Finish.
    ''' The order is: input named, input path valid, output named, counted selection nonzero, then
    ''' field chosen when merging by field. For example, a valid input and output with labSelected
    ''' at "0" in thickness mode shows the alternate selection-missing message.
    ''' </summary>
    Private Sub EnableCmdFinish()
        Dim s As String
        Dim layerName As String
        Dim d As Double
        Dim sql As String

        sql = Me.cmbLay.Text

        If Trim(sql).Length = 0 Then
            Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_InputRequired
            Me.cmdFinish.Enabled = False

            Return
        End If

        s = cmbLay.Text
        Dim res As Boolean = PathValidator.IsValidPath(s, ModDataFod.gAcceptedVectorExtensions)
        If res = False Then
            Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_InputRequiredWrongName
            Me.cmdFinish.Enabled = False

            Return
        End If

        ' Only reached for a valid input. It builds the query prefix from the layer name, and
        ' Button1 later extends that prefix with an AND clause to count the attribute selection.
        sql = My.Resources.ResourceCYVOVO.Str_SelectOuter & LayerService.GetLayerName(s) & My.Resources.ResourceCYVOVO.Str_SelectMid
        Me.labSQLStart.Text = sql


        layerName = txtResult.Text
        If Trim(layerName).Length = 0 Then
            Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_OutputRequired
            Me.cmdFinish.Enabled = False


            Return
        End If


        ' labSelected is only ever written by this form as an integer string, so the conversion
        ' succeeds. Changing the mode or threshold resets it to "0", so the selection must be
        ' recounted before Finish enables.
        d = Convert.ToDouble(Me.labSelected.Text)
        If d = 0 Then
            If Me.opAttribute.Checked Then
                Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_SelectionMissing
            Else
                Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_SelectionMissingAlt


            End If
            Me.cmdFinish.Enabled = False


            Return
        End If

        If Me.opField.Checked Then
            If Me.cmbFields.SelectedIndex < 0 Then
                Me.labMessage.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_FieldRequired
                Me.cmdFinish.Enabled = False

                Return
            End If
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Lists the loaded layers whose geometry types are in gGeoTypes. A Nothing or empty collection
    ''' leaves cmbLay empty.
    ''' </summary>
    Private Sub FillLayerCombo()
        Dim layerList As New Collection

        ' Load errors are shown in a message box, and the combo keeps whatever was added before
        ' the failure.
        Try
            layerList = LayerService.LoadLayers(Me.gGeoTypes)

            If layerList Is Nothing Then
                Return
            End If
            If layerList.Count > 0 Then
            Else
                Return
            End If
            Dim i As Integer
            ' The VB Collection is indexed from 1, so the loop runs from 1 to Count inclusive.
            For i = 1 To layerList.Count
                Me.cmbLay.Items.Add(layerList.Item(i))

            Next
        Catch myException As Exception
            MsgBox(myException.Message)
        End Try

    End Sub


    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, c, False)
        Return



    End Sub

    Private Sub txtResult_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        EnableCmdFinish()
    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the layer named in cmbLay. An empty name returns before anything
    ''' is cleared. A Nothing result leaves the list empty, which blocks field-mode merging.
    ''' </summary>
    Private Sub FillFieldCombo()
        Dim a As String
        Dim s As String = Me.cmbLay.Text
        If s.Length = 0 Then
            Return
        End If

        Me.cmbFields.Items.Clear()
        Me.cmbFields.Text = ""

        Dim fieldList As List(Of String)
        fieldList = FieldService.GetFieldNamesList(s, ModStringsFod.FieldListFilter, True)

        If fieldList Is Nothing Then
            Exit Sub
        End If

        For Each a In fieldList

            Me.cmbFields.Items.Add(a)

        Next

    End Sub

#End Region

    ''' <summary>
    ''' FilterKeyChar's result becomes e.Handled; True discards the typed character before it
    ''' reaches the box.
    ''' </summary>
    Private Sub txtRatio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRatio.KeyPress

        Dim tb As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, c, False)

    End Sub

    Private Sub txtRatio_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRatio.TextChanged
        ' A count made for another threshold does not apply to this one, so the user must recount.
        Me.labSelected.Text = "0"
        ' The count was just set to zero, so this check disables Finish until cmdRatio counts
        ' again.
        Call EnableCmdFinish()
    End Sub

    ''' <summary>
    ''' Shows the expression group and hides the threshold group. The cleared expression must be
    ''' rebuilt and recounted with Button1 before finishing.
    ''' </summary>
    Private Sub opAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opAttribute.Click
        Me.grRatio.Visible = False
        Me.grAtt.Visible = True
        Me.txtExpression.Text = ""

        Call EnableCmdFinish()

    End Sub

    ''' <summary>
    ''' Switches to thickness mode and fills the min, max and mean labels from the layer's thickness
    ''' statistics. cmdRatio later reads those labels back. Any error is swallowed, and the labels
    ''' then keep their earlier text.
    ''' </summary>
    Private Sub opThickness_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opThickness.Click
        Using New WaitCursor()
            Me.grRatio.Visible = True
            Me.grAtt.Visible = False
            Me.labSelected.Text = "0"
            Me.grRatio.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_MeanThickness

            Try
                Dim min As Double = 0
                Dim max As Double = 0
                Dim mean As Double = 0
                Dim b As Boolean = LayerService.GetMinMaxMeanLinearThickness(Me.cmbLay.Text, GeoConst.EliminateByThickness, min, max, mean)
                If b Then
                    ' The labels get 8 decimals and are written only when the statistics call
                    ' succeeds.
                    Me.labMin.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Min & FormatNumber(min, 8)
                    Me.labMax.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Max & FormatNumber(max, 8)
                    Me.labMean.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Mean & FormatNumber(mean, 8)

                End If

                ' The default threshold is 20% above the minimum: a minimum of 2.5 gives
                ' "3.00000000". If the statistics failed, min stays 0 and the threshold becomes 0.
                ' Setting the text also resets labSelected through txtRatio_TextChanged.
                Me.txtRatio.Text = FormatNumber(min * 1.2, 8)
                Call EnableCmdFinish()
            Catch
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same steps as thickness mode, but with the circularity statistic and its own group caption.
    ''' </summary>
    Private Sub opCircularity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opCircularity.Click
        Using New WaitCursor()
            Me.grRatio.Visible = True
            Me.grAtt.Visible = False
            Me.labSelected.Text = "0"
            Me.grRatio.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_MeanName
            Try
                Dim min As Double = 0
                Dim max As Double = 0
                Dim mean As Double = 0
                Dim b As Boolean = LayerService.GetMinMaxMeanLinearThickness(Me.cmbLay.Text, GeoConst.EliminateByCircularity, min, max, mean)
                If b Then
                    Me.labMin.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Min & FormatNumber(min, 8)
                    Me.labMax.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Max & FormatNumber(max, 8)
                    Me.labMean.Text = My.Resources.ResourceCYVOVO.Str_Eliminate_Mean & FormatNumber(mean, 8)

                End If

                ' With a minimum of 0.4 the default becomes "0.48000000".
                Me.txtRatio.Text = FormatNumber(min * 1.2, 8)
                Call EnableCmdFinish()
            Catch
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Opens the query builder over the wizard. A blank expression from it leaves the current
    ''' expression untouched.
    ''' </summary>
    Private Sub cmdExpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExpression.Click

        If Trim(Me.cmbLay.Text).Length = 0 Then
            MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_FieldsRequired)
            Return
        End If

        Dim queryBuilder As New QueryBuilderForm(Me.cmbLay.Text)
        queryBuilder.StartPosition = FormStartPosition.Manual
        queryBuilder.Left = Me.Left
        queryBuilder.Top = Me.Top

        Dim expr As String = queryBuilder.GetExpressionSql()
        If Trim(expr).Length > 0 Then
            Me.txtExpression.Text = expr
        End If
        Return

    End Sub

    ''' <summary>
    ''' Counts the features matched by the attribute query and stores the count in labSelected for
    ''' the Finish check. A count of zero returns before EnableCmdFinish is called, so Finish keeps
    ''' its previous state until the next check.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using New WaitCursor()
            If Trim(cmbLay.Text).Length = 0 Then
                Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_FieldsRequired)
                Return

            End If

            Dim layerSelection As PathValidator = PathValidator.OpenOGRVectPath(Me.cmbLay.Text)
            If layerSelection Is Nothing Then
                Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_FieldsRequired)
                Return
            End If

            ' The query is the prefix built in EnableCmdFinish, then the AND text, then the
            ' trimmed expression.
            Dim mysql As String = labSQLStart.Text & My.Resources.ResourceCYVOVO.Str_AND & Trim(txtExpression.Text)

            Try
                Dim lsStruct As New PathValidator()
                Dim layerDefn As OSGeo.OGR.FeatureDefn = layerSelection.Layer.GetLayerDefn()
                ' ExecuteSQL runs on the data source with no spatial filter; the empty dialect
                ' string selects OGR's default SQL dialect.
                lsStruct.Layer = layerSelection.DataSource.ExecuteSQL(mysql, Nothing, "")
                If Not lsStruct Is Nothing Then
                    Dim i As Long
                    ' A force argument of 1 makes OGR compute the count even when that means
                    ' reading every feature.
                    i = lsStruct.Layer.GetFeatureCount(1)
                    If i = 0 Then
                        Me.labSelected.Text = i.ToString
                        Return
                    Else
                        Me.labSelected.Text = i.ToString

                    End If
                End If

                Call EnableCmdFinish()
            Catch ex As Exception
                MsgBox(ex.Message)

            Finally
                ' Finally also runs for the Return after a zero count, so the opened layer is
                ' closed on every path inside the Try.
                layerSelection.Close()
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Counts the features that fall under the threshold for the active mode. The threshold must
    ''' lie in the range min &lt;= t &lt; max, using the values shown in the labels. An out-of-range
    ''' value is replaced by min*1.2, and that change resets the count through TextChanged.
    ''' </summary>
    Private Sub cmdRatio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRatio.Click

        Using New WaitCursor()

            If Not IsNumeric(Trim(Me.txtRatio.Text)) Then
                Me.labSelected.Text = "0"
                Return
            End If

            ' The split keeps everything after the first ": " as element 1, so a label reading
            ' "Min: 0.5" yields 0.5.
            Dim minVal As Double = CType(Split(Me.labMin.Text, ": ", 2)(1), Double)
            Dim maxVal As Double = CType(Split(Me.labMax.Text, ": ", 2)(1), Double)
            ' With min 2 and max 10, a threshold of 10 is rejected as too big and becomes "2.4".
            ' CType to String is used here, not FormatNumber, so no fixed decimals are written.
            If CType(Me.txtRatio.Text, Double) >= maxVal Then

                Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_ValueTooBig, , My.Resources.ResourceCYVOVO.Str_Information)
                Me.txtRatio.Text = CType(minVal * 1.2, String)

                Return

            End If

            ' With min 2, a threshold of 1.5 is rejected as too low and reset the same way.
            If CType(Me.txtRatio.Text, Double) < minVal Then

                Dim myResult As MsgBoxResult = MsgBox(My.Resources.ResourceCYVOVO.Str_Eliminate_ValueTooLow, , My.Resources.ResourceCYVOVO.Str_Information)
                Me.txtRatio.Text = CType(minVal * 1.2, String)

                Return
            End If

            Try

                Dim N As Integer

                ' Only the two threshold modes count. In attribute mode N stays 0, and that keeps
                ' Finish disabled.
                If Me.opThickness.Checked Then
                    N = LayerService.GetSelectedCountLinearThickness(Me.cmbLay.Text, GeoConst.EliminateByThickness, CDbl(Trim(Me.txtRatio.Text)))
                ElseIf Me.opCircularity.Checked Then
                    N = LayerService.GetSelectedCountLinearThickness(Me.cmbLay.Text, GeoConst.EliminateByCircularity, CDbl(Trim(Me.txtRatio.Text)))
                Else
                    N = 0
                End If

                Me.labSelected.Text = N.ToString


                Call EnableCmdFinish()
            Catch
                ' A failed count reads as zero, and the Finish check is skipped.
                Me.labSelected.Text = "0"
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Hides the field picker; EnableCmdFinish applies the field requirement only when opField is
    ''' checked.
    ''' </summary>
    Private Sub opLargest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opLargest.Click
        Me.grField.Visible = False
        EnableCmdFinish()
    End Sub

    Private Sub opLongest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opLongest.Click
        Me.grField.Visible = False
        EnableCmdFinish()
    End Sub

    ''' <summary>
    ''' Shows the field picker. Finish stays disabled until a field is selected.
    ''' </summary>
    Private Sub opField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opField.Click
        Me.grField.Visible = True
        EnableCmdFinish()
    End Sub

    ''' <summary>
    ''' Choosing a field can satisfy the last check in EnableCmdFinish.
    ''' </summary>
    Private Sub cmbFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFields.SelectedIndexChanged
        EnableCmdFinish()
    End Sub
End Class

''' <summary>
''' The selection and elimination methods the wizard hands EliminateX, as the engine names them:
''' feature number (attribute query) selects by attributes; linear thickness and circularity take
''' the engine's two smallest-fraction selections (area, perimeter); the largest area and longest
''' shared border neighbours are the engine's LargestArea and LargestCommonBorder. Merging by an
''' attribute sends the field as the join field, which the engine takes with LargestCommonBorder
''' (it refuses that method without one): neighbours with the same value first, then the longest
''' shared border.
''' </summary>
Friend Module GeoConst
    ''' <summary>
    ''' cmdFinish_Click compares the chosen mode against this value to decide whether the expression
    ''' is sent.
    ''' </summary>
    Friend Const EliminateByAttribute As String = "SelectByAttributes"
    Friend Const EliminateByThickness As String = "AreaSmallestPercent"
    Friend Const EliminateByCircularity As String = "PerimeterSmallestPercent"
    Friend Const EliminateByArea As String = "LargestArea"
    Friend Const EliminateByLongestBorder As String = "LargestCommonBorder"
    ''' <summary>
    ''' Shares its value with EliminateByLongestBorder; cmdFinish_Click tells the two apart only by
    ''' passing the selected field.
    ''' </summary>
    Friend Const EliminateByField As String = "LargestCommonBorder"
End Module

''' <summary>
''' The layer kinds the path checks name: the same argument the other wizards give IsValidPath
''' (it does not change the check).
''' </summary>
Friend Module ModDataFod
    ''' <summary>
    ''' A ReadOnly value read from the application string table when the module is first used. Every
    ''' IsValidPath call in the wizard passes this same value.
    ''' </summary>
    Friend ReadOnly gAcceptedVectorExtensions As String = App.StringTable.Lookup(1586)
End Module

''' <summary>The field list filter: any filter but an OGR type name lists every field.</summary>
Friend Module ModStringsFod
    ''' <summary>
    ''' The constant FillFieldCombo passes as the filter argument to GetFieldNamesList.
    ''' </summary>
    Friend Const FieldListFilter As String = "FieldListFilter"
End Module
