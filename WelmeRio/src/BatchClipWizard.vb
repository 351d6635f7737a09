' Collects the inputs for a batch clip: source layers in lst2, one polygon clip layer in cmbLay,
' an output location in txtResult, a prefix and a force flag. The constructor fills lst2 with
' workspace layers of four geometry types and fills cmbLay with polygon layers. The browse buttons
' add more entries through ValbeLix dialogs and store the last input and output folders in
' AppGlobals.Settings. Most edits to the inputs call ToggleStatus, which shows the first problem
' in labMessage and enables cmdFinish only when every check passes. cmdFinish joins the source
' names, runs the clip, reports through the shared ResultDialog and closes the form.
Imports System.ComponentModel
Imports System.IO
Imports System.Web.Script.Serialization
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class BatchClipWizard

    ''' <summary>
    ''' A field initializer runs before the constructor body, so this path already exists when New
    ''' builds the help URL from it.
    ''' </summary>
    Private _helpHtmlPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' The help file path is wrapped between two string-table entries to form the address the
        ' browser navigates to.
        Dim url = StringTable.Lookup(26263) + _helpHtmlPath + StringTable.Lookup(86665)

        helpBrowser.Navigate(url)
        ' typeList must be filled before fillWorkspaceLayerList runs, because that method passes
        ' it to LoadLayers; layerTypeList must likewise be filled before fillLayerList.
        typeList = New List(Of GeoType)
        typeList.Add(GeoType.Point)
        typeList.Add(GeoType.Polyline)
        typeList.Add(GeoType.Text)
        typeList.Add(GeoType.Polygon)


        layerTypeList = New List(Of GeoType)
        layerTypeList.Add(GeoType.Polygon)

        labMessage.Text = ""

        resolvedClipLayer = String.Empty

        ' ToggleStatus is not called here, so cmdFinish keeps its designer state until the first
        ' input event.
        fillWorkspaceLayerList()
        fillLayerList()

    End Sub

    Private Sub fillWorkspaceLayerList()
        Dim layerlist As New Collection
        Try
            layerlist = LayerService.LoadLayers(typeList)
            If layerlist IsNot Nothing Then
                If layerlist.Count > 0 Then
                    Dim i As Integer
                    ' The returned Collection is 1-based, hence the loop from 1 to Count. If
                    ' LoadLayers throws, the error goes to a message box and the list stays as
                    ' filled so far.
                    For i = 1 To layerlist.Count
                        lst2.Items.Add(layerlist.Item(i))
                    Next
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same loading pattern as fillWorkspaceLayerList, but restricted to polygon layers and
    ''' targeting cmbLay, the clip-layer choices.
    ''' </summary>
    Private Sub fillLayerList()
        Dim layerlist As New Collection
        Try
            layerlist = LayerService.LoadLayers(layerTypeList)
            If layerlist IsNot Nothing Then
                If layerlist.Count > 0 Then
                    Dim i As Integer
                    For i = 1 To layerlist.Count
                        cmbLay.Items.Add(layerlist.Item(i))
                    Next
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdClipLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdClipLayer.Click
        Try
            Dim objLayer As GeoFileItem
            ' Single-select dialog limited by SourceFilter to polygon items, so only polygons can
            ' become the clip layer.
            Dim dlg1 As New ValbeLix
            Dim curDirectory1 As String
            curDirectory1 = AppGlobals.Settings.inputDialogPath

            dlg1.SetPath(curDirectory1)
            dlg1.Filter = AddressOf SourceFilter

            dlg1.ShowDialog()
            objLayer = dlg1.GeoFileItem


            ' A cancelled dialog yields Nothing; leaving here keeps the stored input folder
            ' unchanged.
            If objLayer Is Nothing Then
                Exit Sub
            End If

            Dim strLayer As String
            strLayer = objLayer.FullFeatureName

            ' A folder item is remembered as itself and a file item as its parent, e.g.
            ' C:\data\a.shp stores C:\data.
            If objLayer.FileType = GeoFileType.Folder Then
                AppGlobals.Settings.inputDialogPath = objLayer.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(objLayer.FullFileName)
            End If


            ' Entries are not checked for duplicates, so picking the same layer twice gives two
            ' entries. Selecting the new entry sets cmbLay.Text, which ToggleStatus reads.
            cmbLay.Items.Add(strLayer)
            Dim ind1 As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = ind1

            ToggleStatus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts the same four geometry types as typeList; the source-layer dialog uses it.
    ''' </summary>
    Private Function polyFilter(obj As FileItem) As Boolean
        Return obj.GeoItem.GeoType = GeoType.Point Or obj.GeoItem.GeoType = GeoType.Polyline Or obj.GeoItem.GeoType = GeoType.Text Or obj.GeoItem.GeoType = GeoType.Polygon
    End Function

    ''' <summary>
    ''' Restricts the output dialog to file geodatabase items.
    ''' </summary>
    Private Function filterFunc1(obj As FileItem) As Boolean
        Return obj.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen after a clip layer has been entered.
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(65631), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim strDataName As String
            Dim dlg1 As New ValbeLix
            Dim curDirectory As String
            curDirectory = AppGlobals.Settings.outputDialogPath

            dlg1.SetPath(curDirectory)
            dlg1.Text = StringTable.Lookup(62161)
            dlg1.Filter = AddressOf filterFunc1
            Dim objDsn As GeoFileItem
            objDsn = dlg1.SaveToWorkplace

            ' A cancelled save leaves strDataName empty, which later clears txtResult and makes
            ' ToggleStatus report a missing output.
            If objDsn Is Nothing Then
                strDataName = String.Empty
            Else
                strDataName = objDsn.FullFileName

                AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(objDsn.FullFileName)

                ' The chosen output must already exist as a directory; otherwise the box is
                ' cleared and Finish stays disabled.
                Dim exists As Boolean = Directory.Exists(strDataName)

                If Not exists Then
                    Dim msgres = MsgBox(StringTable.Lookup(62196) & strDataName)
                    ' The directory does not exist.
                    txtResult.Text = String.Empty
                    Exit Sub
                End If
            End If

            ' Setting the text fires txtResult.TextChanged, which also runs ToggleStatus.
            txtResult.Text = Trim(strDataName)
            ToggleStatus()
        Catch ex As Exception
            Dim msgres = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim clip As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim strClipLayer As String = cmbLay.Text
        Dim strTarget As String = txtResult.Text
        Dim strResult As String = ""

        ' When the license check fails, no clip runs, but the result dialog below is still shown
        ' with the failure text.
        If (Not InputValidator.checkExtensionLicense()) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(60986)
        Else
            Dim res As Integer
            Dim strSource As String = String.Empty
            Dim i As Integer
            For i = 0 To lst2.Items.Count - 1
                ' The separator is appended after every name, so sources a and b become a,
                ' separator, b, separator, including a trailing separator.
                strSource = strSource & lst2.Items.Item(i).ToString & StringTable.Lookup(5274)
            Next

            Dim strPrefix As String = txtPrefix.Text
            Dim bForce As Boolean = chkForce.Checked

            ' A return value of 0 is treated as success; any other value clears
            ' ResultStore.ResultPath before showing the error text.
            res = clip.BatchClip(strSource, strClipLayer, strTarget, strPrefix, bForce)

            If res = 0 Then
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
            Else
                ResultStore.ResultPath = ""
                App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
            End If
        End If

        ' The shared result dialog opens modally at the wizard's top-left corner, owned by the
        ' wizard's owner; the wizard is closed and disposed only after it returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()

        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Geometry types whose workspace layers are offered as sources.
    ''' </summary>
    Private typeList As List(Of GeoType)

    Private Sub cmbType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Geometry types allowed for the clip layer; only Polygon.
    ''' </summary>
    Private layerTypeList As List(Of GeoType)

    ''' <summary>
    ''' Dataset resolved from the clip layer, recomputed each time the clip layer passes validation
    ''' in ToggleStatus.
    ''' </summary>
    Private resolvedClipLayer As String

    ''' <summary>
    ''' Bound to TextChanged, so typing a clip layer by hand also revalidates.
    ''' </summary>
    Private Sub cmbLayer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        ToggleStatus()
    End Sub

    Private Sub CurDirectory_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        ToggleStatus()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: sources present, each source a valid path, clip layer non-blank
    ''' and valid, output non-blank. The first failure sets its message, disables cmdFinish and
    ''' returns, so only one message shows at a time. The output folder's existence is not rechecked
    ''' here.
    ''' </summary>
    Private Sub ToggleStatus()
        If lst2.Items.Count = 0 Then
            labMessage.Text = StringTable.Lookup(86467)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To lst2.Items.Count - 1
            Dim strLay As String = lst2.Items.Item(i).ToString
            If ((Not PathValidator.IsValidPath(strLay, StringTable.Lookup(1586)))) Then
                labMessage.Text = StringTable.Lookup(86516) & strLay
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Next

        Dim strParent As String
        strParent = cmbLay.Text
        If Trim(strParent).Length = 0 Then
            labMessage.Text = StringTable.Lookup(86565)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If (Not PathValidator.IsValidPath(strParent, StringTable.Lookup(1586))) Then
            labMessage.Text = StringTable.Lookup(86608)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Reached only when the clip layer has passed both checks above.
        resolvedClipLayer = LayerService.GetDatasetFromLayer(strParent)

        Dim strResult As String
        strResult = txtResult.Text
        If Trim(strResult).Length = 0 Then
            labMessage.Text = StringTable.Lookup(62263)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmdSource_Click(sender As System.Object, e As System.EventArgs) Handles cmdLayersToClip.Click
        Try
            Dim dlg1 As New ValbeLix
            Dim curDirectory As String
            curDirectory = AppGlobals.Settings.inputDialogPath

            dlg1.SetPath(curDirectory)
            dlg1.Filter = AddressOf polyFilter
            ' Multi-select, so one dialog can add several source layers.
            dlg1.MultiSelect = True

            Dim dlgRes = dlg1.ShowDialog()

            Dim strLayer As String

            Dim itemCount As Integer = dlg1.SelectedItems.Count

            Dim objGeoFile As GeoFileItem = dlg1.GeoFileItem

            ' With no selection the method returns before adding items or updating the stored
            ' input folder.
            If itemCount < 1 Then
                Return
            End If

            Dim i As Integer
            For i = 0 To dlg1.SelectedItems.Count - 1
                strLayer = dlg1.SelectedItems(i).FullFeatureName
                ' A layer equal to the current clip layer text is skipped, so it is not clipped by
                ' itself; repeats among sources are still added.
                If strLayer <> cmbLay.Text Then
                    Dim ind1 = lst2.Items.Add(strLayer)
                End If
            Next

            Dim strFileName As String

            strFileName = objGeoFile.FullFileName
            ' Uses the dialog's single GeoFileItem, not the selected list, to decide which folder
            ' to remember.
            If objGeoFile.FileType = GeoFileType.Folder Then
                AppGlobals.Settings.inputDialogPath = objGeoFile.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(objGeoFile.FullFileName)
            End If

            ToggleStatus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Polygon-only filter for the clip-layer dialog.
    ''' </summary>
    Private Function SourceFilter(obj As FileItem) As Boolean
        Return obj.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub lst2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If lst2.Items.Count > 0 Then
            ' Delete, up and down are enabled only while at least one source is selected.
            If lst2.SelectedItems.Count > 0 Then
                cmd1.Enabled = True
                cmd3.Enabled = True
                cmd4.Enabled = True

            Else
                cmd1.Enabled = False
                cmd3.Enabled = False
                cmd4.Enabled = False
            End If
        Else
            cmd1.Enabled = False
        End If

        ToggleStatus()

    End Sub

    Private Sub cmdDelete_Click1(sender As System.Object, e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        ' Iterating backwards keeps the unvisited indices valid after each removal, e.g. with
        ' items 1 and 3 selected, 3 is removed first, then 1.
        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) Then
                lst2.Items.RemoveAt(i)
            End If
        Next
        ToggleStatus()
    End Sub

    Private Sub cmdUp_Click(sender As System.Object, e As System.EventArgs) Handles cmd3.Click
        ' Only the item at SelectedIndex moves; index 0 cannot move up. It is removed, reinserted
        ' one place higher and reselected.
        If lst2.SelectedIndex > 0 Then
            Dim strItem As String = lst2.SelectedItem.ToString
            Dim indx As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(indx)
            lst2.Items.Insert(indx - 1, strItem)
            lst2.SelectedIndex = indx - 1
        End If
    End Sub

    Private Sub cmdDown_Click(sender As System.Object, e As System.EventArgs) Handles cmd4.Click
        ' The last item cannot move down, e.g. with three items index 2 is rejected.
        If lst2.SelectedIndex >= 0 And lst2.SelectedIndex < lst2.Items.Count - 1 Then
            Dim strItem As String = lst2.SelectedItem.ToString
            Dim indx As Integer = lst2.SelectedIndex
            lst2.Items.RemoveAt(indx)
            lst2.Items.Insert(indx + 1, strItem)
            lst2.SelectedIndex = indx + 1
        End If
    End Sub
End Class
