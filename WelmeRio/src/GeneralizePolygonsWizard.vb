' Implements a wizard form that collects a polygon input layer, an output location and a positive
' tolerance, then runs polygon generalization and reports the outcome in the shared result dialog.
' The layer combo is filled at construction, and the two browse buttons add an input layer or set
' the output path. Every edit to the input text, output text or tolerance goes through
' CheckForFinish, which enables Finish only when all checks pass. The Finish handler runs the job,
' records or clears the stored result path, shows the result dialog and closes the wizard. The
' last folders used for input and output are kept in App.AppGlobals.Settings between uses.
Imports AlneRix
Public Class GeneralizePolygonsWizard


    ''' <summary>
    ''' Built once per instance at field initialization from the workspace directory plus a
    ''' string-table suffix; the constructor wraps it with a prefix and suffix to form the address
    ''' it navigates to.
    ''' </summary>
    Private mPathHelpFile As String = App.AppContext.Workspace.Info.DirectoryPath + App.StringTable.Lookup(44614)


    ' список типов объектов, которые могут быть исходными для окна
    Private mInputGeoTypes As List(Of GeoCore.GeoType)

    Public Sub New()

        InitializeComponent()

        Dim helpFile As String = App.StringTable.Lookup(26263) & mPathHelpFile & App.StringTable.Lookup(96233)
        Me.helpBrowser.Navigate(helpFile)

        ' инициализация списка полигональных файлов
        mInputGeoTypes = New List(Of GeoCore.GeoType)()
        mInputGeoTypes.Add(GeoCore.GeoType.Polygon)

        ' инициализация контролов
        Me.labMessage.Text = ""
        ' Must run after mInputGeoTypes is filled, because FillCombos passes that list to
        ' LoadLayers so that only polygon layers are listed.
        FillCombos()

    End Sub

    ''' <summary>
    ''' A cancelled picker returns Nothing and leaves the combo unchanged. For a file geodatabase
    ''' the remembered path is the geodatabase itself; for other types it is the containing folder,
    ''' so picking C:\data\parcels.shp stores C:\data.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            Dim selectInputFileForm As New GeoCore.Tools.ValbeLix()
            Dim inputPath As String = App.AppGlobals.Settings.inputDialogPath

            selectInputFileForm.SetPath(inputPath)
            selectInputFileForm.Filter = AddressOf Me.GeoTypeFilter

            selectInputFileForm.ShowDialog()

            Dim inputFileItem As GeoCore.GeoFileItem = selectInputFileForm.GeoFileItem
            If inputFileItem Is Nothing Then
                Return
            End If

            Dim layerName As String = inputFileItem.FullFeatureName

            If inputFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = inputFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(inputFileItem.FullFileName)
            End If


            ' The chosen layer is appended even if the combo already lists it, then selected. The
            ' explicit CheckForFinish call refreshes the state even when the selection leaves the
            ' text unchanged.
            cmbLay.Items.Add(layerName)
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index


            CheckForFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Picker predicate for the input dialog; it accepts only items whose geometry type is Polygon.
    ''' </summary>
    Private Function GeoTypeFilter(item As GeoCore.Tools.FileItem) As Boolean

        Return (item.GeoItem.GeoType = GeoCore.GeoType.Polygon)

    End Function

    ''' <summary>
    ''' Output picker predicate; it accepts file geodatabase and shapefile items of any geometry
    ''' type.
    ''' </summary>
    Private Function ShapeFilter(item As GeoCore.Tools.FileItem) As Boolean

        Return ((item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile))

    End Function


    ''' <summary>
    ''' An input layer must be chosen before an output location. For a file geodatabase the output
    ''' name is the file path, a string-table separator and the layer name; otherwise it is the file
    ''' path alone. A cancel or a rejected layer leaves an empty name. Clearing txtResult on error
    ''' triggers CheckForFinish, which then disables Finish.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try

            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Return
            End If


            Dim selectOutputFileForm As New GeoCore.Tools.ValbeLix()

            Dim outputPath As String = App.AppGlobals.Settings.outputDialogPath

            selectOutputFileForm.SetPath(outputPath)
            selectOutputFileForm.Filter = AddressOf Me.ShapeFilter

            Dim outputFileItem As GeoCore.GeoFileItem = selectOutputFileForm.Save()
            Dim layerName As String

            If outputFileItem IsNot Nothing Then

                If (outputFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                    layerName = outputFileItem.FullFileName & App.StringTable.Lookup(5310) & outputFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = outputFileItem.FullFileName
                Else
                    layerName = outputFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(outputFileItem.FullFileName)
                End If


                ' проверки на существование файла-результата
                If App.PathValidator.IsValidPath(layerName, App.StringTable.Lookup(1586)) Then
                    ' The layer-file check runs only when the path check passes; a name that fails
                    ' the path check is passed on unchanged.
                    Dim flgRet As Boolean = App.LayerService.IsLayerFileValid(layerName)
                    If Not flgRet Then
                        Dim result As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & layerName)
                        layerName = String.Empty
                    End If
                End If

            Else
                layerName = String.Empty
            End If

            Dim resultFileName As String = App.LayerService.BuildResultPath(layerName)
            txtResult.Text = resultFileName
            CheckForFinish()


        Catch ex As Exception
            MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty

        End Try

    End Sub


    ''' <summary>
    ''' If the selection check fails, the shared dialog shows the validator's message and the wizard
    ''' closes without running. A return value of 0 counts as success and stores the output path;
    ''' any other value clears ResultPath.
    ''' </summary>
    Private Sub ProcessWizard(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim intRet As Integer

        Dim istrInputShapeFile As String = cmbLay.Text
        Dim ostrOutputFile As String = txtResult.Text

        Dim strMsg As String = ""
        If Not App.InputValidator.CheckLayerSelection(istrInputShapeFile, strMsg, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = strMsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()

            Me.Close()
            Me.Dispose()
            Return

        End If

        ' CheckForFinish keeps Finish disabled while the tolerance text is not a positive number.
        Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)
        Dim flgStandAlone As Boolean = chkStandAlone.Checked

        intRet = outRun.GeneralizePolygons(istrInputShapeFile, ostrOutputFile, tolerance, flgStandAlone)

        If intRet = 0 Then
            App.ResultStore.SaveResultPath(ostrOutputFile)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)

        End If


        ' The shared dialog opens at the wizard's own top-left corner and takes the wizard's
        ' owner, so it appears in place of the form that is about to close.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()


    End Sub

    ''' <summary>
    ''' Closes without running anything or changing the stored result path.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing directly in the combo is validated on every keystroke, the same way as a picked
    ''' layer.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckForFinish()
    End Sub


    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckForFinish()
    End Sub


    ''' <summary>
    ''' The checks run in a fixed order and the first failure sets its message and disables Finish:
    ''' empty input, invalid input path, empty output, then the tolerance. The units label is
    ''' refreshed only when the first three checks pass. For the tolerance, "abc", "0" and "-2" all
    ''' fail with the same message, while " 0.5 " passes after trimming.
    ''' </summary>
    Private Sub CheckForFinish()


        Dim strInputLayerName As String
        Dim strOutputFileName As String

        strInputLayerName = Me.cmbLay.Text
        If Trim(strInputLayerName).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Return
        End If


        strOutputFileName = Me.txtResult.Text

        If App.PathValidator.IsValidPath(strInputLayerName, App.StringTable.Lookup(1586)) = False Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Return
        End If


        If Trim(strOutputFileName).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Return
        End If

        Me.lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(strInputLayerName)

        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim tolerance As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If tolerance <= 0 Then
                labMessage.Text = App.StringTable.Lookup(96144)
                cmdFinish.Enabled = False
                Return
            End If
        Else
            labMessage.Text = App.StringTable.Lookup(96144)
            cmdFinish.Enabled = False
            Return
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub


    Private Sub FillCombos()

        ' The empty Collection is replaced by whatever LoadLayers returns; Nothing or an empty
        ' result leaves the combo untouched.
        Dim TableList As New Collection
        ' Any load error is shown in a message box and leaves the combo empty or partly filled.
        Try

            TableList = App.LayerService.LoadLayers(mInputGeoTypes)

            If Not TableList Is Nothing Then
                If TableList.Count > 0 Then
                    Dim cout As Integer = TableList.Count

                    Dim i As Integer
                    ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
                    For i = 1 To cout Step +1
                        Me.cmbLay.Items.Add(TableList.Item(i))
                    Next
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Each tolerance edit re-runs the full validation, so Finish follows the tolerance text as it
    ''' changes.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        CheckForFinish()

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim ch As Char = e.KeyChar

        ' Setting Handled to True suppresses the key, so the helper's result decides which
        ' characters can reach the tolerance box.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, ch, False)
    End Sub


End Class
