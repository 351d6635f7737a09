' A Windows Forms wizard that converts a point layer into a point layer with Z and/or M values
' taken from chosen attribute fields. The constructor loads the help page and fills the layer list
' with point layers. Changing the layer text refills the Z and M field lists. Every change to the
' layer, output or field text reruns CheckResult, which is the only code that enables Finish.
' Finish passes the four control texts to CYVOVOOutRun.PointsToPointsZM and reports the outcome in
' the shared result dialog.
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix
Imports App

Public Class PointsToPointsZMWizard
    ''' <summary>
    ''' The field initializer runs before the constructor body, so the help path is ready when New
    ''' builds the help URL.
    ''' </summary>
    Private helpFileName As String = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

#Region "Constructors"

    Sub New()

        InitializeComponent()

        'Help
        Dim url As String = StringTable.Lookup(26263) & helpFileName & StringTable.Lookup(59041)
        helpBrowser.Navigate(url)

        ' This must be set before FillDataSources, which passes it to LayerService.LoadLayers. The
        ' field stays Nothing until this line.
        lFilterSupportedTypes = New List(Of GeoType)
        lFilterSupportedTypes.Add(GeoType.Point) 'FILTER BY POINTS

        Me.labMessage.Text = ""

        FillDataSources()

    End Sub

#End Region

#Region "Methods"

#End Region

#Region "EventHandlers"

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        Try

            ' - Get filename
            Dim dlgFile As New ValbeLix

            Dim DirName As String = AppGlobals.Settings.inputDialogPath

            dlgFile.SetPath(DirName)

            ' The dialog lists only items that IsTab accepts, which means point layers.
            dlgFile.Filter = AddressOf IsTab

            dlgFile.ShowDialog()

            Dim GeoFileItem = dlgFile.GeoFileItem

            ' A Nothing item means the user picked nothing, so the list and the remembered path
            ' stay unchanged.
            If GeoFileItem Is Nothing Then
                Exit Sub
            End If

            Dim strLayerFullName = GeoFileItem.FullFeatureName

            ' - Store parent directory
            If GeoFileItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = GeoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(GeoFileItem.FullFileName)
            End If

            ' - Set
            Me.cmbLay.Items.Add(strLayerFullName)
            ' Selecting the newly added last item changes cmbLay.Text, which fires
            ' cmbLay_TextChanged to refill the field lists. Picking the same layer twice adds a
            ' second identical entry.
            Dim n As Integer
            n = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = n

            CheckResult()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function IsTab(item As FileItem) As Boolean

        Return item.GeoItem.GeoType = GeoType.Point

    End Function

    ''' <summary>
    ''' Output targets are limited to file geodatabases and MapInfo files.
    ''' </summary>
    Private Function FilterInterAndTab(item As FileItem) As Boolean

        Return item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.MapInfo

    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            ' An input layer must be chosen before an output can be picked.
            If Me.cmbLay.Text = String.Empty Then
                Dim res = MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            ' - Output directory
            Dim dlgFile As New ValbeLix
            Dim dirName As String = AppGlobals.Settings.outputDialogPath
            dlgFile.SetPath(dirName)

            dlgFile.Filter = AddressOf FilterInterAndTab

            Dim fi = dlgFile.Save()

            Dim sLay As String
            If fi IsNot Nothing Then
                If fi.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is addressed as the geodatabase path, a looked-up
                    ' separator and the layer name.
                    sLay = fi.FullFileName & StringTable.Lookup(5310) & fi.LayerName
                    AppGlobals.Settings.outputDialogPath = fi.FullFileName 'сохраняем имя файла
                Else
                    sLay = fi.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fi.FullFileName)
                End If

                ' If the path passes validation but the layer file check fails, sLay is emptied
                ' after the message.
                If PathValidator.IsValidPath(sLay, StringTable.Lookup(1586)) Then
                    Dim res = LayerService.IsLayerFileValid(sLay)
                    If Not res Then
                        MsgBox(StringTable.Lookup(45431) & sLay)
                        sLay = String.Empty
                    End If
                End If
            Else
                sLay = String.Empty
            End If

            ' Even an empty sLay goes through BuildResultPath. Setting txtResult fires its
            ' TextChanged handler, which revalidates.
            Dim res0 = LayerService.BuildResultPath(sLay)
            Me.txtResult.Text = res0

            CheckResult()


        Catch ex As Exception
            Dim res = MsgBox(ex.Message)
            ' Clearing the output makes CheckResult disable Finish through txtResult_TextChanged,
            ' as long as the text actually changed.
            Me.txtResult.Text = String.Empty
        End Try


    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        ' Finish is enabled only after CheckResult passes, so these texts have already been
        ' validated when this runs.
        Dim CYVOVOOutRun As CYVOVOOutRun = New CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim sInputPointLayer As String = Me.cmbLay.Text
        Dim sOutput As String = Me.txtResult.Text
        Dim sZField As String = Me.cmbZ.Text
        Dim sMField As String = Me.cmbM.Text

        Dim iRes = CYVOVOOutRun.PointsToPointsZM(sInputPointLayer, sOutput, sZField, sMField)

        ' A return of 0 counts as success and stores the output path. Any other value clears
        ' ResultStore.ResultPath.
        If iRes = 0 Then
            ResultStore.SaveResultPath(sOutput)
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' The modal result dialog opens at the wizard's position with the same owner. The wizard
        ' closes and disposes only after that dialog returns.
        With AppContext.MainForms.ResultDialog
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left
            .Top = Me.Top
            .Owner = Me.Owner
            Dim dl As DialogResult = .ShowDialog()
        End With

        Me.Close()
        Me.Dispose()

    End Sub

#End Region

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A new layer clears and refills both field lists before validation, so old Z/M choices never
    ''' carry over.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged

        FillFields()

        CheckResult()

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged

        CheckResult()

    End Sub

    ''' <summary>
    ''' The checks run in a fixed order, and the first failure sets its message, disables Finish and
    ''' stops. For example, with a valid layer and output, Z empty and M set to a field that exists,
    ''' the Z check is skipped, the M check passes, and Finish is enabled.
    ''' </summary>
    Private Sub CheckResult()

        Dim sLayer = Me.cmbLay.Text
        Dim sResult As String = Me.txtResult.Text

        If Trim(sLayer).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Not PathValidator.IsValidPath(sLayer, StringTable.Lookup(1586)) Then
            Me.labMessage.Text = StringTable.Lookup(45737)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(sResult).Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        ' At least one of Z or M is required, and each one given must exist in the layer.
        If Me.cmbZ.Text.Length = 0 And Me.cmbM.Text.Length = 0 Then
            Me.labMessage.Text = StringTable.Lookup(58889)
            Me.cmdFinish.Enabled = False
            Exit Sub

        End If

        If Me.cmbZ.Text.Length > 0 Then
            Dim resf As Boolean = FieldService.CheckFieldExistence(sLayer, Me.cmbZ.Text)
            If resf = False Then
                Me.labMessage.Text = StringTable.Lookup(57086)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        If Me.cmbM.Text.Length > 0 Then
            Dim resf As Boolean = FieldService.CheckFieldExistence(sLayer, Me.cmbM.Text)
            If resf = False Then
                Me.labMessage.Text = StringTable.Lookup(58962)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub

    Private Sub cmbZ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZ.SelectedIndexChanged

    End Sub

    Private Sub cmbM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbM.SelectedIndexChanged

    End Sub

    Private Sub cmbZ_TextChanged(sender As Object, e As EventArgs) Handles cmbZ.TextChanged
        CheckResult()
    End Sub

    Private Sub cmbM_TextChanged(sender As Object, e As EventArgs) Handles cmbM.TextChanged
        CheckResult()
    End Sub

    ''' <summary>
    ''' This is assigned only in the constructor, before FillDataSources runs.
    ''' </summary>
    Private lFilterSupportedTypes As List(Of GeoType)

    ''' <summary>
    ''' Заполняет список с доступными источниками данных
    ''' </summary>
    Private Sub FillDataSources()

        ' LoadLayers errors are shown in a message box, and a Nothing or empty result leaves the
        ' list empty.
        Dim CollS As New Collection

        Try
            ' Errors from LoadLayers are shown in a message box. A Nothing or empty result leaves
            ' the list empty.
            CollS = LayerService.LoadLayers(lFilterSupportedTypes)

            If CollS IsNot Nothing Then
                If CollS.Count > 0 Then
                    Dim ii, iCount As Integer
                    iCount = CollS.Count

                    ' A VB Collection is 1-based, so the loop runs from 1 to Count.
                    For ii = 1 To iCount
                        Me.cmbLay.Items.Add(CollS(ii))
                    Next ii
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' An empty layer text leaves the field lists untouched. Otherwise both lists get the same
    ''' field names.
    ''' </summary>
    Private Sub FillFields()

        Dim tabl As String = Me.cmbLay.Text

        If tabl.Length = 0 Then
            Return
        End If

        Me.cmbZ.Items.Clear()
        Me.cmbM.Items.Clear()

        ' Blanking these texts fires their TextChanged handlers, so CheckResult reports that no Z
        ' or M field is set until one is chosen.
        Me.cmbZ.Text = ""
        Me.cmbM.Text = ""

        Dim lf = FieldService.GetFieldNamesList(tabl, StringTable.Lookup(8183), False)

        ' A Nothing result leaves both lists empty after they were cleared.
        If lf Is Nothing Then
            Return
        End If

        For Each s As String In lf
            Me.cmbZ.Items.Add(s)
            Me.cmbM.Items.Add(s)
        Next

    End Sub

End Class
