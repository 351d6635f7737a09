' A Windows Forms wizard that gets a polygon layer, an output location and an optional fuzzy
' tolerance, then calls CleanGaps on a CYVOVOOutRun object and reports the outcome in the shared
' result dialog. The input layer name lives in cmbLay.Text and the output path in txtResult.Text.
' CheckForAllowClose reads both and runs after nearly every edit, so cmdFinish is enabled only
' while the current state passes its checks. The folders last used in the open and save dialogs
' are written back to the application settings, so the next dialog opens where the last one ended.
Imports System.Windows.Forms
Imports System.IO
Imports GeoCore.Tools

Public Class CleanGapsWizard
    ''' <summary>
    ''' Help page path, built by adding a fixed relative path to the workspace directory.
    ''' </summary>
    Private help_filename As String = App.AppContext.Workspace.Info.DirectoryPath + "help\CleanGapsWizard.html"
    ''' <summary>
    ''' Geometry types passed to LoadLayers when the layer list is filled; the constructor puts only
    ''' Polygon in it.
    ''' </summary>
    Private litem_list As List(Of GeoCore.GeoType)
    Public Sub New()
        InitializeComponent()
        ' The string table entry is appended straight after the file path, and the result is used
        ' as a file URL.
        Dim URL = "file:///" + help_filename + App.StringTable.Lookup(99832)
        helpBrowser.Navigate(URL)
        litem_list = New List(Of GeoCore.GeoType)
        litem_list.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""
        ' Must run after litem_list is filled, because FillLayerList passes that list to
        ' LoadLayers.
        FillLayerList()
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim file_item As GeoCore.GeoFileItem
            Dim item_name As String
            Dim etFD As New ValbeLix
            Dim sInputDialogPath As String = App.AppGlobals.Settings.inputDialogPath
            etFD.SetPath(sInputDialogPath)
            ' The open dialog lists only polygon items.
            etFD.Filter = AddressOf TypeFileFilter
            etFD.ShowDialog()

            file_item = etFD.GeoFileItem

            ' Nothing is returned when the dialog is cancelled, so the wizard stays unchanged.
            If file_item Is Nothing Then Exit Sub
            item_name = file_item.FullFeatureName
            ' For a file geodatabase the geodatabase path itself is remembered; for other types
            ' only its containing folder is remembered.
            If file_item.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = file_item.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(file_item.FullFileName)  'имя папки
            End If
            ' The name is appended even if it is already in the list, so duplicates can appear.
            ' Selecting it changes cmbLay.Text, which resets the tolerance through
            ' cmbLay_TextChanged.
            cmbLay.Items.Add(item_name)
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index
            CheckForAllowClose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function TypeFileFilter(ByVal item As FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    ''' <summary>
    ''' Output targets are limited to file geodatabases and shapefiles.
    ''' </summary>
    Private Function TypeFileFilterWrite(ByVal item As FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An input layer is required before an output can be chosen.
            If cmbLay.Text = String.Empty Then
                Dim result = MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim item_name As String
            Dim tab_created As Boolean
            Dim file_created As Boolean


            Dim etFD As New ValbeLix
            Dim sOutputDialogPath As String = App.AppGlobals.Settings.outputDialogPath
            etFD.SetPath(sOutputDialogPath)
            etFD.Filter = AddressOf TypeFileFilterWrite
            Dim par As GeoCore.GeoFileItem = etFD.Save

            If par IsNot Nothing Then
                If par.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Example: geodatabase "C:\d\a.gdb" and layer "gaps" give "C:\d\a.gdb\gaps".
                    item_name = par.FullFileName + "\" + par.LayerName
                    App.AppGlobals.Settings.outputDialogPath = par.FullFileName
                Else
                    item_name = par.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(par.FullFileName)
                End If
                ' The layer-file check runs only for paths that pass IsValidPath. If the
                ' layer-file check fails, a message is shown and the path is cleared.
                tab_created = App.PathValidator.IsValidPath(item_name, App.StringTable.Lookup(1586))
                If tab_created = True Then
                    file_created = App.LayerService.IsLayerFileValid(item_name)

                    If file_created = False Then
                        Dim result = MsgBox(App.StringTable.Lookup(45431) + item_name)
                        item_name = String.Empty
                    End If
                End If
            Else
                item_name = String.Empty
            End If
            Dim col_name As String
            ' BuildResultPath is called even when the choice was cancelled or rejected and
            ' item_name is empty. Writing txtResult raises its TextChanged event, which rechecks
            ' Finish.
            col_name = App.LayerService.BuildResultPath(item_name)
            txtResult.Text = col_name
            CheckForAllowClose()
        Catch ex As Exception
            Dim result = MsgBox(ex.Message)
            ' Clearing the result text disables Finish through txtResult_TextChanged.
            txtResult.Text = String.Empty
        End Try


    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim etWiz As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inLayName As String = cmbLay.Text
        Dim outTable As String = txtResult.Text
        ' Text that IsNumeric rejects, such as an empty box, leaves the tolerance at 0. Text like
        ' " 0.5 " is trimmed and becomes 0.5.
        Dim fuzzy_tolerance As Double = 0
        If IsNumeric(Trim(txtTolerance.Text)) Then
            fuzzy_tolerance = CDbl(Trim(txtTolerance.Text))
        End If
        Dim cleanGaps As Boolean = False
        If chkClean.Checked Then
            cleanGaps = True
        End If
        ' A return value of 0 counts as success; any other value takes the failure branch.
        Dim res As Integer = etWiz.CleanGaps(inLayName, outTable, cleanGaps, fuzzy_tolerance)
        If res = 0 Then
            App.ResultStore.SaveResultPath(outTable)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)

        Else
            App.ResultStore.ResultPath = "" 'для очистки этого в праграмме во время показа сообщения
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        ' The dialog opens at the wizard's top-left corner and shares the wizard's owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim result = App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' The wizard closes and is disposed after the modal result dialog returns, whatever the
        ' outcome.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


    End Sub
    ''' <summary>
    ''' Fires for both typing and list selection. Each change replaces any hand-entered tolerance
    ''' with the new layer's default.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ResetFuzzyTolerance()
        CheckForAllowClose()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckForAllowClose()
    End Sub


    ''' <summary>
    ''' Checks, in this order, that the layer is not blank, that its path is valid, and that the
    ''' output is not blank. The first failure shows its message, disables Finish and stops. The
    ''' tolerance text is not checked here.
    ''' </summary>
    Private Sub CheckForAllowClose()
        Dim layname As String = cmbLay.Text

        If Trim(layname).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45692)

            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim tab_create As Boolean
        tab_create = App.PathValidator.IsValidPath(layname, App.StringTable.Lookup(1586))
        If tab_create = False Then
            labMessage.Text = App.StringTable.Lookup(45737)

            cmdFinish.Enabled = False
            Exit Sub
        Else

            ' The units label is refreshed only when the layer path passes the check.
            lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(layname)
        End If

        Dim text As String = txtResult.Text
        If Trim(text).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(45796)

            cmdFinish.Enabled = False
            Exit Sub
        End If


        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub CancelWizard_Activated(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CancelWizard_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CancelWizard_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckForAllowClose()
    End Sub

    Private Sub CancelWizard_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckForAllowClose()
    End Sub

    ''' <summary>
    ''' Load errors are shown in a message box, leaving the list empty or partial; layers can
    ''' still be added by hand.
    ''' </summary>
    Private Sub FillLayerList()
        ' This empty collection is replaced by whatever LoadLayers returns.
        Dim layers As New Collection
        Try
            layers = App.LayerService.LoadLayers(litem_list)
            If layers IsNot Nothing Then
                If layers.Count > 0 Then
                    ' Collection indexes start at 1, so the loop runs from 1 to Count.
                    For i As Integer = 1 To layers.Count
                        cmbLay.Items.Add(layers(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txt As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        ' Setting Handled to True drops the typed character, so FilterKeyChar decides which keys
        ' reach the box.
        e.Handled = App.NativeMethods.FilterKeyChar(txt, key, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        CheckForAllowClose()
    End Sub

    ''' <summary>
    ''' The tolerance group is shown only while cleaning is checked. cmdFinish_Click reads the same
    ''' checkbox to set its cleanGaps flag.
    ''' </summary>
    Private Sub checkPrecision_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClean.CheckedChanged
        If chkClean.Checked Then
            grFuzzy.Visible = True
        Else
            grFuzzy.Visible = False
        End If
    End Sub
    'Выводим в текстбокс по умолчанию
    Private Sub ResetFuzzyTolerance()
        Dim layname As String = cmbLay.Text

        ' A blank or invalid layer leaves the current tolerance text unchanged.
        If Trim(layname).Length = 0 Then Exit Sub

        'Проверим есть ли такой слой
        Dim tab_create As Boolean
        tab_create = App.PathValidator.IsValidPath(layname, App.StringTable.Lookup(1586))
        If tab_create = False Then Exit Sub

        ' Assigning the text raises txtTolerance_TextChanged, which runs CheckForAllowClose again.
        txtTolerance.Text = App.LayerService.GetDefaultFuzzyTolerance(layname).ToString
    End Sub

    ''' <summary>
    ''' Restores the layer's default tolerance after the user has edited it.
    ''' </summary>
    Private Sub cmbResetFuzzy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbResetFuzzy.Click
        ResetFuzzyTolerance()
    End Sub

End Class
