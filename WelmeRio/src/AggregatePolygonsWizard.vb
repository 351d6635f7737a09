' Collects an input polygon layer, an output layer path, a tolerance and an optional maximum area,
' then runs a polygon aggregation tool and reports the outcome in a shared result dialog. The
' constructor loads the help page and fills the layer combobox with polygon layers from
' LayerService. The browse buttons add an input layer or set the output path, and they remember
' the chosen folder in AppGlobals.Settings. Edits to the layer, result, tolerance and max area
' fields re-run CheckData, which keeps Finish disabled until every check passes. cmdFinish_Click
' reads the fields, calls AggregatePolygons, stores or clears the result path, shows the result
' dialog over the wizard and closes the form.
Imports System.IO
Imports System.Windows.Forms
Imports GeoCore
Imports GeoCore.Tools
Imports App
Public Class AggregatePolygonsWizard

#Region " Начальные присвоения "

    ''' <summary>
    ''' Built from the workspace directory when the form is created; the constructor turns it into a
    ''' file URL with a Top anchor for the embedded browser.
    ''' </summary>
    Private helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help\AggrPolygonsWizard.htm"
    ''' <summary>
    ''' Geometry filter passed to LayerService.LoadLayers; it holds only Polygon, so the combobox is
    ''' seeded with polygon layers alone.
    ''' </summary>
    Private lstGeo As List(Of GeoType)

    Sub New()
        ' Этот вызов является обязательным для конструктора форм Windows.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        ' Open necessary help file 
        Dim helpFileRef As String = "file:///" & helpFile & "#Top"
        helpBrowser.Navigate(helpFileRef)

        lstGeo = New List(Of GeoType)
        lstGeo.Add(GeoType.Polygon)
        ' Starts with no message; CheckData sets it once a field changes.
        labMessage.Text = ""

        ' Fill combobox with list of polygon layers
        FillVectorLayersComboBox()
    End Sub

#End Region

#Region " General Dialog - first tab "

    ''' <summary>
    ''' If the dialog returns no item, the handler exits and the combobox and saved path are left
    ''' unchanged.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' Use filter
            Dim FD As New ValbeLix()
            Dim initialPath As String = AppGlobals.Settings.inputDialogPath
            FD.SetPath(initialPath)

            ' Set file name filter - only polygon layers are aloowed
            FD.Filter = AddressOf Me.PolygonFileNameTypeFilter
            ' Запускаем диалог
            FD.ShowDialog()

            ' Check file item
            Dim efi As GeoFileItem = FD.GeoFileItem
            If efi Is Nothing Then
                Exit Sub
            End If

            Dim nameFC As String = efi.FullFeatureName

            ' Set new path to the file name in dialog settings
            If efi.FileType = GeoFileType.FileGDB Then
                ' A file geodatabase is itself remembered as the next start path, since the layer
                ' lives inside it; other types keep their containing directory.
                AppGlobals.Settings.inputDialogPath = efi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(efi.FullFileName)
            End If

            ' Add feature class name to the list
            cmbLay.Items.Add(nameFC)

            ' We have a new feature class - select it in the combobox
            Dim sidx As Integer = cmbLay.Items.Count - 1
            ' The new name was appended last, so with three existing entries it gets index 3 and
            ' becomes the combobox text.
            cmbLay.SelectedIndex = sidx

            ' Check data correctness
            CheckData()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

    End Sub
    ' Filter procedures
    Private Function PolygonFileNameTypeFilter(efi As FileItem) As Boolean
        ' This is filter for Polygon file names
        Return (efi.GeoItem.GeoType = GeoType.Polygon)
    End Function
    ''' <summary>
    ''' Output filter accepts file geodatabase or MapInfo items whatever their geometry type.
    ''' </summary>
    Private Function FileNameTypeFilter(efi As FileItem) As Boolean
        ' This is filter for polygon and MapInfo layers
        Return (efi.GeoItem.FileType = GeoFileType.FileGDB Or efi.GeoItem.FileType = GeoFileType.MapInfo)
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' Проверяем, что слой скопирован
            If cmbLay.Text = String.Empty Then
                ' Without an input layer the output dialog is not opened at all.
                Dim myMsgResult As MsgBoxResult = _
                    MsgBox(
                       "msgMakeCopyFirst",
                       MsgBoxStyle.OkOnly,
                       "Caption")
                Exit Sub
            End If

            ' Use filter
            Dim FD As New ValbeLix()
            Dim initialPath As String = AppGlobals.Settings.outputDialogPath
            FD.SetPath(initialPath)

            ' Set file name filter
            FD.Filter = AddressOf Me.FileNameTypeFilter

            ' Run dialog
            Dim efi As GeoFileItem = FD.Save

            ' Output file name
            Dim resultName As String
            If Not efi Is Nothing Then
                ' Спрашиваем (в случае необходимости), можно перезаписать
                Dim permitOverwrite As Boolean
                If efi.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the database path, then
                    ' AppGlobals.LayerSign, then the layer name.
                    resultName = efi.FullFileName & AppGlobals.LayerSign & efi.LayerName
                    ' Set new path to the file name in dialog settings
                    AppGlobals.Settings.outputDialogPath = efi.FullFileName
                Else
                    resultName = efi.FullFileName
                    ' Set new path to the file name in dialog settings
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(efi.FullFileName)
                End If

                ' Only names that already pass validation are checked for overwrite; when
                ' IsLayerFileValid returns False the user is told and the name is blanked.
                If PathValidator.IsValidPath(resultName, "") Then
                    permitOverwrite = LayerService.IsLayerFileValid(resultName)
                    If Not permitOverwrite Then
                        Dim myMsgResult As MsgBoxResult = MsgBox("msgNotOverwrite" & resultName)
                        resultName = String.Empty
                    End If
                End If
            Else
                resultName = String.Empty
            End If

            ' Create possible unique feature class name
            Dim uniqueResult As String = LayerService.BuildResultPath(resultName)
            ' Assigning the text raises txtResult_TextChanged, so CheckData runs here as well as
            ' on the next line.
            Me.txtResult.Text = uniqueResult
            CheckData()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the field makes CheckData disable Finish with the blank-output message.
            Me.txtResult.Text = String.Empty
            Exit Sub
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim outEtWrap = New AlneRix.CYVOVOOutRun(True, "factGeoWrap")

        Dim inVect As String = cmbLay.Text
        Dim outAwl As String = txtResult.Text
        ' Blank or non-numeric max area falls back to 0, e.g. "12.5" gives 12.5 and "" gives 0.
        Dim maxArea As Double = 0
        If IsNumeric(Trim(txtMaxArea.Text)) Then
            maxArea = CDbl(Trim(txtMaxArea.Text))
        End If
        ' Tolerance gets the same fallback, though CheckData only enables Finish for a positive
        ' numeric tolerance.
        Dim tol As Double = 0
        If IsNumeric(Trim(txtTolerance.Text)) Then
            tol = CDbl(Trim(txtTolerance.Text))
        End If
        ' Run the tool
        Dim result As Integer = outEtWrap.AggregatePolygons(inVect, outAwl, tol, maxArea, False)

        ' Adding layer
        If result = 0 Then
            ' A return of 0 counts as success and the output path is saved; any other code clears
            ' ResultPath.
            ResultStore.SaveResultPath(outAwl)

            App.AppContext.MainForms.ResultDialog.labRes.Text = "OperationSuccess"
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "OperationFail"
        End If

        ' Show results
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' Manual start position lets Left and Top place the dialog exactly where the wizard sits;
        ' it takes the wizard's owner because the wizard closes right after.
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        ' ShowDialog blocks until the result dialog closes; only then is the wizard closed and
        ' disposed.
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        CheckData()
    End Sub
    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckData()
    End Sub
    ' Procedure checks data correctness in the first Tab
    Private Sub CheckData()

        ' Input layer
        Dim inLaydata As String = cmbLay.Text
        ' Checks run in order layer, output, tolerance; the first failure sets its message key,
        ' disables Finish and exits, so one message shows at a time.
        If Trim(inLaydata).Length = 0 Then
            labMessage.Text = "inpVectLayBlank"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If Not PathValidator.IsValidPath(inLaydata, "") Then
                labMessage.Text = "selLayNotExists"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Show units

        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inLaydata)
        ' Units are read only after the layer path validates, and both unit labels show the same
        ' linear units.
        lblUnits1.Text = lblUnits.Text
        ' Output
        Dim resData As String = txtResult.Text
        If Trim(resData).Length = 0 Then
            labMessage.Text = "outTableBlank"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Tolerance must parse and be above zero: "0" gives TolLessAllValue, "x" gives
        ' TolNotNumber; max area is not checked here.
        If (IsNumeric(Trim(txtTolerance.Text))) Then
            If (CDbl(Trim(txtTolerance.Text)) <= 0) Then
                labMessage.Text = "TolLessAllValue"

                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = "TolNotNumber"

            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

#End Region



#Region " Other functions "


    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs)
    End Sub

    Private Sub txtTolerance_TextChanged_1(sender As Object, e As EventArgs)
        CheckData()
    End Sub

    Private Sub txtMinArea_TextChanged(sender As Object, e As EventArgs)
        CheckData()
    End Sub
    ' Procedure fills the incoming vector file combobox
    Private Sub FillVectorLayersComboBox()

        Dim colPolygonLayers As Collection = New Collection
        Try
            ' Set file name filter - only polygon layers are aloowed
            colPolygonLayers = LayerService.LoadLayers(lstGeo)
            ' A missing or empty layer collection leaves the combobox empty without any message.
            If colPolygonLayers Is Nothing Then
                Exit Sub
            End If
            If colPolygonLayers.Count <= 0 Then
                Exit Sub
            End If
            ' Collection is 1-based, hence the loop from 1 to Count.
            For i As Integer = 1 To colPolygonLayers.Count
                cmbLay.Items.Add(colPolygonLayers(i))
            Next i
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtMaxArea_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxArea.KeyPress, txtTolerance.KeyPress
        Dim txt As TextBox = sender
        Dim ch As Char = e.KeyChar
        ' FilterKeyChar decides per keystroke for both the max area and tolerance boxes; True
        ' marks the key handled so it never reaches the textbox.
        Dim hress As Boolean = NativeMethods.FilterKeyChar(txt, ch, False)
        e.Handled = hress
    End Sub

    Private Sub txtMaxArea_TextChanged(sender As Object, e As EventArgs) Handles txtMaxArea.TextChanged, txtTolerance.TextChanged
        CheckData()
    End Sub


#End Region


End Class
