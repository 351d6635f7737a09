' Collects a polyline input layer, an output location, node-kind options and an ID field, then
' runs a node export and reports the outcome in the shared result dialog. The constructor opens
' the help page and fills the layer list. The input and output buttons open file dialogs whose
' last folders persist in AppGlobals.Settings. Every change to the layer or result text reruns
' CheckInput, which alone enables Finish. Finish checks the layer again, calls ExportNodes,
' records the result path only on a zero return, shows the dialog over this form, then closes and
' disposes the form.
Imports System.IO
Imports GeoCore
Imports AlneRix
Imports App

Public Class ExportNodesWizard
    ''' <summary>
    ''' Built from the workspace directory plus a looked-up string; its only use is inside the help
    ''' address below.
    ''' </summary>
    Private WizForm As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    Private LinesGeoTypes As List(Of GeoType)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim websp As String = StringTable.Lookup(26263) & WizForm & StringTable.Lookup(103730)
        helpBrowser.Navigate(websp)

        ' Only layers of GeoType.Polyline are offered, which matches the IsVector filter on the
        ' input dialog.
        LinesGeoTypes = New List(Of GeoType)
        LinesGeoTypes.Add(GeoType.Polyline)
        labMessage.Text = ""

        ' Must run after LinesGeoTypes is filled, because PopulateLayers passes that list to
        ' LoadLayers.
        PopulateLayers()
    End Sub

    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim etfdia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix()
            Dim bInFolder As String = AppGlobals.Settings.inputDialogPath
            ' The dialog opens at the last remembered input path, and IsVector limits it to
            ' polyline items.
            etfdia.SetPath(bInFolder)
            etfdia.Filter = AddressOf IsVector

            Dim dr As DialogResult = etfdia.ShowDialog
            Dim gfl As GeoFileItem = etfdia.GeoFileItem
            ' A cancelled dialog yields Nothing, so the list and settings stay unchanged.
            If gfl Is Nothing Then
                Exit Sub
            End If

            Dim resName As String = gfl.FullFeatureName
            ' A shapefile remembers its full file name; other types remember only the containing
            ' folder.
            If gfl.FileType = GeoFileType.Shapefile Then AppGlobals.Settings.inputDialogPath = gfl.FullFileName Else AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(gfl.FullFileName)


            ' The name is appended even if already listed; selecting the last index raises
            ' TextChanged, which refreshes the field list and revalidates.
            Dim x = cmbLay.Items.Add(resName)
            Dim i = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = i
            CheckInput()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for polyline items.
    ''' </summary>
    Private Function IsVector(ByVal item As GeoCore.Tools.FileItem) As Boolean
        IsVector = item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    Private Function IsVectorOrServices(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Or evaluates both comparisons; the result is True for Shapefile or FileGDB items.
        IsVectorOrServices = item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try

            ' An input layer is required before an output can be chosen.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(45380), 0, StringTable.Lookup(10131))
            Else
                Dim resName As String
                Dim etfdia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix()
                Dim bOutFolder As String = AppGlobals.Settings.outputDialogPath
                etfdia.SetPath(bOutFolder)
                etfdia.Filter = AddressOf IsVectorOrServices
                Dim gfl As GeoFileItem = etfdia.Save()

                If Not gfl Is Nothing Then
                    If gfl.FileType = GeoFileType.Shapefile Then
                        resName = gfl.FullFeatureName
                        AppGlobals.Settings.outputDialogPath = gfl.FullFileName
                    Else
                        resName = gfl.FullFileName
                        AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(gfl.FullFileName)
                    End If
                    ' A name that passes path validation but not IsLayerFileValid is reported and
                    ' cleared; a name that fails path validation is passed on unchanged.
                    If PathValidator.IsValidPath(resName, StringTable.Lookup(1586)) Then
                        Dim isWorkspace As Boolean = LayerService.IsLayerFileValid(resName)
                        If Not isWorkspace Then
                            MsgBox(StringTable.Lookup(45431) & resName)
                            resName = String.Empty
                        End If

                    End If
                Else
                    resName = String.Empty
                End If

                ' Even an empty name reaches BuildResultPath; setting txtResult raises
                ' TextChanged, which runs CheckInput.
                Dim rs = LayerService.BuildResultPath(resName)
                txtResult.Text = rs
                CheckInput()
            End If
            
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result text makes CheckInput disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As CYVOVOOutRun = New CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim NetName As String = cmbLay.Text
        Dim Nodes As String = txtResult.Text

        Dim errm As String = ""
        ' Validation is repeated at finish time; on failure errm is shown in the result dialog and
        ' the wizard closes without exporting.
        Dim reced As Boolean = InputValidator.CheckLayerSelection(NetName, errm, "")

        If Not reced Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errm
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim Dangling As Boolean
        ' Each checkbox chooses whether dangling, pseudo or regular nodes are exported.
        If chkDangling.Checked Then Dangling = True Else Dangling = False

        Dim Pseudo As Boolean
        If chkPseudo.Checked Then Pseudo = True Else Pseudo = False

        Dim Regular As Boolean
        If chkRegular.Checked Then Regular = True Else Regular = False

        ' Empty when the chosen layer offered no fields.
        Dim NodeIDAttribute As String = cmbFields.Text

        Dim resl As Integer = outRun.ExportNodes(NetName, Nodes, Dangling, Pseudo, Regular, NodeIDAttribute)
        ' Zero means success; any other value clears the stored result path.
        If resl = 0 Then
            ResultStore.SaveResultPath(Nodes)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The dialog opens at this form's top-left corner under the same owner; ShowDialog blocks
        ' until it closes, then this form closes and disposes.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        PopulateFields()
        CheckInput()
    End Sub

    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        CheckInput()
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure sets its message and disables Finish. For
    ''' example, a valid layer with a blank result stops at the third check. Trim makes
    ''' whitespace-only text count as empty.
    ''' </summary>
    Private Sub CheckInput()

        Dim inputLayer As String = cmbLay.Text

        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim rs As String = txtResult.Text
        Dim reced As Boolean = PathValidator.IsValidPath(inputLayer, StringTable.Lookup(1586))

        If Not reced Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(rs).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub PopulateLayers()
        Dim arres As New Collection
        Try
            ' A failure while loading shows its message, leaving the list empty or partly
            ' filled.
            arres = LayerService.LoadLayers(LinesGeoTypes)

            If Not arres Is Nothing Then
                If arres.Count > 0 Then
                    Dim lent = arres.Count
                    ' The Collection is indexed from 1, so the loop runs from 1 to Count.
                    For i As Integer = 1 To lent
                        cmbLay.Items.Add(arres(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub PopulateFields()
        Dim checkName As String = cmbLay.Text
        ' An empty layer name returns before the clear, so the previous layer's fields stay
        ' listed.
        If checkName.Length = 0 Then Exit Sub
        cmbFields.Items.Clear()
        cmbFields.Text = ""

        Dim fs As List(Of String) = FieldService.GetFieldNamesList(checkName, StringTable.Lookup(8196), True)
        ' A Nothing list leaves the field box cleared and empty.
        If fs Is Nothing Then Exit Sub

        For Each item As String In fs
            Dim i = cmbFields.Items.Add(item)
        Next
    End Sub

End Class
