' Runs a wizard that copies chosen fields from a reference layer into an input layer and writes an
' output layer. The constructor fills the input combo from LayerService. Editing the input refills
' the reference combo through InitCamp, and editing the reference reloads the field list through
' GetFields. Each browse button remembers its folder in AppGlobals.Settings, so both input-side
' pickers share one remembered path. Every change runs checkFinishButtonEnabled, which gates
' Finish, and Finish calls CopyFields and hands the outcome to the shared result dialog.
Imports System.IO
Imports AlneRix
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class CopyFieldsWizard

    Private dlgHelpPath As String
    ''' <summary>
    ''' Geometry types offered as inputs; LoadLayers uses this list both here and in InitCamp, and
    ''' LayerAndFeatureFilter repeats the same four types for the file picker.
    ''' </summary>
    Private inptTypes As List(Of GeoType)

    Public Sub New()
        MyBase.New()

        ' The help page path is built once from the workspace directory; the browser opens it at
        ' its "parameters" anchor.
        dlgHelpPath = App.AppContext.Workspace.Info.DirectoryPath + "\Help\CopyFields.htm"

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim url As String = "file://" + dlgHelpPath + "#parameters"
        helpBrowser.Navigate(url)

        inptTypes = New List(Of GeoType)
        inptTypes.Add(GeoType.Polygon)
        inptTypes.Add(GeoType.Polyline)
        inptTypes.Add(GeoType.Text)
        inptTypes.Add(GeoType.Point)

        labMessage.Text = ""
        ' This must run after inptTypes is filled, because the load passes that list to
        ' LoadLayers.
        Call CopyFieldsWizard_Load()
    End Sub

    ''' <summary>
    ''' Adds every layer of the accepted types to the input combo; a load error is shown in a
    ''' message box and leaves the combo partly filled.
    ''' </summary>
    Private Sub CopyFieldsWizard_Load()
        Dim fldList As New Collection

        Try
            fldList = LayerService.LoadLayers(inptTypes)
            If Not (fldList Is Nothing) Then
                If fldList.Count > 0 Then
                    ' The VB Collection is one-based, so the loop runs from 1 to Count.
                    For i As Integer = 1 To fldList.Count
                        cmbLay.Items.Add(fldList(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user browse for an input layer. Selecting the added entry changes cmbLay's text,
    ''' which triggers InitCamp and refreshes the reference choices.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Dim item As GeoFileItem

        Try
            Dim dlg As New GeoCore.Tools.ValbeLix
            dlg.SetPath(AppGlobals.Settings.inputDialogPath)
            dlg.Filter = New Predicate(Of FileItem)(AddressOf LayerAndFeatureFilter)
            dlg.ShowDialog()
            item = dlg.GeoFileItem
            If item Is Nothing Then Exit Sub
            Dim phName As String = item.FullFeatureName
            ' For a file geodatabase the geodatabase path itself is remembered; for other files
            ' the containing folder is remembered, so the next dialog opens there.
            If item.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
            End If

            With cmbLay
                ' Items.Add always appends, so picking the same layer twice adds a second entry;
                ' the last entry is then selected.
                Dim pos As Integer = .Items.Add(phName)
                Dim last As Integer = .Items.Count - 1
                .SelectedIndex = last
            End With
            Call checkFinishButtonEnabled()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function LayerAndFeatureFilter(ByVal item As FileItem) As Boolean
        ' Uses Or, not OrElse, so all four comparisons are evaluated, and item.GeoItem must be
        ' set.
        LayerAndFeatureFilter = (item.GeoItem.GeoType = GeoType.Polygon Or item.GeoItem.GeoType = GeoType.Polyline _
                                 Or item.GeoItem.GeoType = GeoType.Point Or item.GeoItem.GeoType = GeoType.Text)
    End Function

    Private Function OutLayerFilter(ByVal item As FileItem) As Boolean
        ' Output may only be a file geodatabase feature class or a shapefile.
        OutLayerFilter = (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Chooses the output. Without an input layer it warns and stops; a cancelled dialog leaves an
    ''' empty name, which still goes through BuildResultPath.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                ' Display OK Message Box
                MsgBox(StringTable.Lookup(45380), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim dlg As New GeoCore.Tools.ValbeLix
            dlg.SetPath(AppGlobals.Settings.outputDialogPath)
            dlg.Filter = New Predicate(Of FileItem)(AddressOf OutLayerFilter)
            Dim item As GeoFileItem = dlg.Save()

            Dim Filename As String
            If item IsNot Nothing Then
                ' In a geodatabase the output is named by its feature name; otherwise by the full
                ' file name.
                If item.FileType = GeoFileType.FileGDB Then
                    Filename = item.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = item.FullFileName
                Else
                    Filename = item.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
                End If

                ' The layer-file check runs only for names that pass IsValidPath; a name that
                ' fails it reaches BuildResultPath unchanged.
                If PathValidator.IsValidPath(Filename, StringTable.Lookup(1586)) = True Then
                    Dim res As Boolean = LayerService.IsLayerFileValid(Filename)
                    If res = False Then
                        MsgBox(StringTable.Lookup(45431) + Filename)
                        Filename = String.Empty
                    End If
                End If
            Else
                Filename = String.Empty
            End If

            Dim resFilename As String = LayerService.BuildResultPath(Filename)
            ' Setting the text also fires txtResult_TextChanged, so the Finish check runs here as
            ' well as on the next line.
            txtResult.Text = resFilename
            Call checkFinishButtonEnabled()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the copy and reports the outcome; a return value of 0 is treated as success.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click

        Dim outGen As New CYVOVOOutRun(True, "CopyFields")
        Dim inpLayerName As String = cmbLay.Text
        Dim refLayerName As String = cmbRefLay.Text
        Dim outLayerName As String = txtResult.Text

        Dim properties As String = String.Empty
        Dim copyFields As List(Of String) = New List(Of String)
        ' SelectedItems is zero-based. For fields A and B, properties becomes vbLf + "A" + vbLf +
        ' "B", a leading line feed before each name.
        For f As Integer = 0 To lstFields.SelectedItems.Count - 1
            copyFields.Add(CStr(lstFields.SelectedItems(f)))
            properties += vbLf + CStr(lstFields.SelectedItems(f))
        Next

        Dim result As Integer = outGen.CopyFields(inpLayerName, refLayerName, outLayerName, properties)

        If (result = 0) Then
            ' On success the output path is stored; on failure ResultPath is cleared so no stale
            ' path remains.
            Call ResultStore.SaveResultPath(outLayerName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' Manual start position lets Left and Top place the result dialog exactly over this
        ' wizard.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top

        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ' Shown modally, so the wizard closes only after the user dismisses the result dialog.
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()

        With Me
            .Dispose()
        End With

    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        ' The reference list depends on the input, so it is rebuilt before the Finish state is
        ' checked.
        Call InitCamp()
        Call checkFinishButtonEnabled()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        Call checkFinishButtonEnabled()
    End Sub

    ''' <summary>
    ''' Rebuilds the reference combo from all layers of the accepted types, skipping the current
    ''' input by a case-insensitive name match, so input "Roads" also excludes "ROADS".
    ''' </summary>
    Private Sub InitCamp()
        Dim fldList As New Collection
        Dim opPath As String = cmbLay.Text

        cmbRefLay.Items.Clear()

        ' Any load error is ignored here, leaving the reference combo empty or partly filled.
        Try
            fldList = LayerService.LoadLayers(inptTypes)
            If Not (fldList Is Nothing) Then
                If fldList.Count > 0 Then
                    For i As Integer = 1 To fldList.Count
                        Dim sfl As String = fldList(i).ToString()
                        If (sfl.ToUpper <> opPath.ToUpper) Then
                            Dim pos As Integer

                            pos = cmbRefLay.Items.Add(fldList(i))

                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks, in order, a non-blank input, an input that passes IsValidPath, a non-blank output, a
    ''' non-blank reference and at least one selected field. The first failure shows its message,
    ''' disables Finish and returns; Finish is enabled only when all checks pass.
    ''' </summary>
    Private Sub checkFinishButtonEnabled()

        Dim inpLayer As String = cmbLay.Text
        ' Trim makes a name of only spaces count as empty.
        If Trim(inpLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outLayer As String = txtResult.Text
        Dim resChk As Boolean = PathValidator.IsValidPath(inpLayer, StringTable.Lookup(1586))
        If Not resChk Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(outLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(51974)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If lstFields.SelectedItems.Count < 1 Then
            labMessage.Text = "Select at leat one field to copy"
            cmdFinish.Enabled = False
            Exit Sub
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the field list from the reference layer. An empty reference name or a Nothing result
    ''' leaves the current list unchanged; otherwise the list is replaced.
    ''' </summary>
    Private Sub GetFields()
        Dim refTable As String = cmbRefLay.Text
        Dim fieldsList As List(Of String)

        If refTable.Length = 0 Then Exit Sub

        fieldsList = FieldService.GetFieldNamesList(refTable, StringTable.Lookup(8148), False)
        If fieldsList Is Nothing Then Exit Sub
        lstFields.Items.Clear()
        For Each fld As String In fieldsList
            lstFields.Items.Add(fld)
        Next

    End Sub

    Private Sub lstFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFields.SelectedIndexChanged
        Call checkFinishButtonEnabled()
    End Sub

    ''' <summary>
    ''' Same as the input browse, but the chosen layer goes to the reference combo, and its text
    ''' change reloads the field list.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As Object, e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim dlg As New GeoCore.Tools.ValbeLix
            dlg.SetPath(AppGlobals.Settings.inputDialogPath)
            dlg.Filter = New Predicate(Of FileItem)(AddressOf LayerAndFeatureFilter)
            dlg.ShowDialog()
            Dim item As GeoFileItem = dlg.GeoFileItem
            If item Is Nothing Then Exit Sub
            Dim phName As String = item.FullFeatureName
            If item.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                ' Shares inputDialogPath with the input browse, so either picker opens where the
                ' other left off.
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
            End If

            With cmbRefLay
                Dim pos As Integer = .Items.Add(phName)
                Dim last As Integer = .Items.Count - 1
                .SelectedIndex = last
            End With
            Call checkFinishButtonEnabled()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbRefLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(sender As Object, e As EventArgs) Handles cmbRefLay.TextChanged
        ' Each edit of the reference text reloads the fields, so earlier selections are cleared
        ' when the list is replaced.
        Call GetFields()
    End Sub
End Class
