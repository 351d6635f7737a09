''' <summary>
''' Wizard form that collects an input layer, a polygon erase layer and a result path, then runs an
''' erase through CYVOVOOutRun and shows the shared result dialog. The constructor loads a help page
''' and fills both combo boxes from LayerService using two geometry-type lists, and the browse
''' buttons add further layers picked in a ValbeLix dialog. Every text change in the two combo boxes
''' or the result box reruns CheckSettings, the only code here that enables cmdFinish. The browse
''' dialogs remember their start folder in the shared Settings input and output paths.
''' </summary>
Public Class EraseWizard
    ''' <summary>
    ''' Built once at field initialisation from the workspace directory and a string table entry;
    ''' the constructor wraps it in two more entries before navigating.
    ''' </summary>
    Dim helpUri As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types offered as input layers; filled in the constructor before fill_Combo_Layer
    ''' reads it.
    ''' </summary>
    Dim lisIn As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' Erase layers are restricted to polygons, matching geoTypeFilter_RefLayer.
    ''' </summary>
    Dim lisRefLay As List(Of GeoCore.GeoType)

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Help-File
        Dim uri = App.StringTable.Lookup(26263) + helpUri + App.StringTable.Lookup(89536)
        helpBrowser.Navigate(uri)

        'Definieren, welche Layer in welcher ComboBox erscheinen sollen
        lisIn = New List(Of GeoCore.GeoType)
        ' Same four types as geoTypeFilter_Poly, so listed layers and browsed layers agree.
        lisIn.Add(GeoCore.GeoType.Point)
        lisIn.Add(GeoCore.GeoType.Polyline)
        lisIn.Add(GeoCore.GeoType.Text)
        lisIn.Add(GeoCore.GeoType.Polygon)

        lisRefLay = New List(Of GeoCore.GeoType)
        lisRefLay.Add(GeoCore.GeoType.Polygon)

        ' Cleared before the combo boxes fill, so no stale text shows until CheckSettings sets a
        ' message.
        labMessage.Text = ""
        ' Both type lists must exist before these calls, because each fill reads its list.
        Call fill_Combo_Layer()
        Call fill_Combo_RefLayer()

    End Sub

    ''' <summary>
    ''' Asks LayerService for layers of the lisIn types and appends each to cmbLay. The Collection
    ''' is 1-based, hence the loop from 1 to Count. A Nothing or empty result leaves the combo
    ''' unchanged, and any exception is shown in a message box instead of leaving the constructor.
    ''' </summary>
    Private Sub fill_Combo_Layer()
        Dim col As New Collection
        Try
            col = App.LayerService.LoadLayers(lisIn)
            If col Is Nothing Then Exit Sub
            Select Case col.Count
                Case Is > 0
                    For i As Integer = 1 To col.Count
                        Me.cmbLay.Items.Add(col.Item(i))
                    Next
                Case Else
                    'Do nothing
            End Select
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as fill_Combo_Layer, but with the polygon-only list, filling cmbRefLay.
    ''' </summary>
    Private Sub fill_Combo_RefLayer()
        'Collection mit Polygon-Files und SHP Polygon-Layer
        Dim col As New Collection
        Try
            col = App.LayerService.LoadLayers(lisRefLay)
            If col Is Nothing Then Exit Sub
            If col.Count > 0 Then
                Select Case col.Count
                    Case Is > 0
                        For i As Integer = 1 To col.Count
                            Me.cmbRefLay.Items.Add(col.Item(i))
                        Next
                    Case Else
                        'Do nothing
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fullFeatureName As String
            Dim item As GeoCore.GeoFileItem
            Dim et_Dlg_I As New GeoCore.Tools.ValbeLix
            Dim tst As String = App.AppGlobals.Settings.inputDialogPath
            et_Dlg_I.SetPath(tst)
            ' The dialog lists only point, polyline, text and polygon items.
            et_Dlg_I.Filter = AddressOf geoTypeFilter_Poly

            'Ruft den Dialog auf
            et_Dlg_I.ShowDialog()

            'Filename ermitteln
            item = et_Dlg_I.GeoFileItem
            ' A cancelled dialog yields Nothing, so neither the settings nor the combo change.
            If item Is Nothing Then
                Exit Sub
            End If
            fullFeatureName = item.FullFeatureName

            'Girdpath ins Setting eintragen
            If item.FileType = GeoCore.GeoFileType.Shapefile Then
                ' For a shapefile the full file name becomes the next start path; otherwise its
                ' parent directory does.
                App.AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
            End If

            'Eintrag hinzufügen
            Me.cmbLay.Items.Add(fullFeatureName)
            ' The new entry is always last, so with three items before the add it sits at index 3.
            ' Selecting it also raises TextChanged.
            Dim lIndex As Integer = Me.cmbLay.Items.Count - 1

            'Eintrag auswählen
            Me.cmbLay.SelectedIndex = lIndex

            'Check
            CheckSettings()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Or is not short-circuiting, so all four comparisons are evaluated.
    ''' </summary>
    Private Function geoTypeFilter_Poly(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point Or item.GeoItem.GeoType = GeoCore.GeoType.Polyline Or
        item.GeoItem.GeoType = GeoCore.GeoType.Text Or item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function
    ''' <summary>
    ''' Used by the save dialog, so only shapefile and FileGDB targets can be picked as output.
    ''' </summary>
    Private Function geoTypeFilter_Shp(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try

            'Layer muss bereits ausgewählt sein
            If cmbLay.Text = String.Empty Then
                ' The output dialog is only offered once an input layer is chosen.
                Dim msBoRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45380), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim fullFeatureName As String
            Dim item As GeoCore.GeoFileItem
            Dim shpExists As Boolean
            Dim test As Boolean
            Dim et_Dlg_O As New GeoCore.Tools.ValbeLix
            Dim tst2 As String = App.AppGlobals.Settings.outputDialogPath
            et_Dlg_O.SetPath(tst2)

            'Nur Shapefiles bzw. geodatabases anzeigen
            et_Dlg_O.Filter = AddressOf geoTypeFilter_Shp

            'Ruft den Dialog auf
            item = et_Dlg_O.Save()
            'item wird nicht zurückgegeben (=nothing) wenn abgebrochen wird
            If Not item Is Nothing Then
                'Filename ermitteln
                If item.FileType = GeoCore.GeoFileType.Shapefile Then
                    ' A shapefile keeps its feature name and remembers the file itself as the
                    ' start path.
                    fullFeatureName = item.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = item.FullFileName
                Else
                    ' Any other type uses the full file name as the result name and remembers its
                    ' directory.
                    fullFeatureName = item.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
                End If


                ' The layer file is only consulted when the path check passes.
                test = App.PathValidator.IsValidPath(fullFeatureName, App.StringTable.Lookup(1586))
                If test = True Then
                    'FileName checken, ob er bereits im Layerfile vergeben ist
                    shpExists = App.LayerService.IsLayerFileValid(fullFeatureName)
                    ' A False result shows the name in a message and empties it, so
                    ' BuildResultPath receives an empty string just as on cancel.
                    If shpExists = False Then
                        Dim msBoRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) + fullFeatureName)
                        fullFeatureName = String.Empty
                    End If
                End If
            Else
                fullFeatureName = String.Empty
            End If

            ' Setting txtResult raises TextChanged, which already runs CheckSettings before the
            ' explicit call.
            Dim et_Str As String = App.LayerService.BuildResultPath(fullFeatureName)

            Me.txtResult.Text = et_Str

            'Check
            CheckSettings()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result keeps cmdFinish disabled, since CheckSettings fails at the
            ' latest on the empty result.
            Me.txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        ' Instanzierung der Run-Klasse übergeben des Help-Filename
        Dim cyvovoRun As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))

        Dim cmbLayString As String = Me.cmbLay.Text
        Dim cmbRefLayString As String = Me.cmbRefLay.Text
        Dim resString As String = Me.txtResult.Text
        Dim force As Boolean = Me.chkForce.Checked
        Dim reproStatus As Integer
        Dim msg As String = ""

        ' CheckLayerSelection can fill msg. On failure a checked force is reported and turned off,
        ' but the erase still runs unforced.
        If App.InputValidator.CheckLayerSelection(cmbLayString, msg, cmbRefLayString) = False Then

            'Error
            If force = True Then
                Dim msg_Str As String = App.StringTable.Lookup(89343)
                Dim tit_Str As String = App.StringTable.Lookup(28508)
                App.MessageService.FormError(msg_Str, tit_Str, False)
                force = False
            End If
        End If

        ' Status 0 counts as success: the result path is saved and the success label set. Any
        ' other value clears ResultPath and shows the failure text.
        reproStatus = cyvovoRun.EraseSingle(cmbLayString, cmbRefLayString, resString, force)
        Select Case reproStatus
            Case = 0
                Call App.ResultStore.SaveResultPath(resString)
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
            Case Else
                App.ResultStore.ResultPath = String.Empty
                App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End Select

        ' The result dialog opens modally at the wizard's top-left corner with the same owner; the
        ' wizard closes only after it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing or selecting an input layer revalidates the form.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        CheckSettings()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        CheckSettings()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input not blank, input path valid, result not blank, erase
    ''' layer not blank, erase layer path valid. The first failure sets its message, disables
    ''' cmdFinish and stops, so an empty result hides a missing erase layer. The result text is only
    ''' checked for blanks, not as a path.
    ''' </summary>
    Private Sub CheckSettings()
        Dim et_Str As String

        'Inputlayer
        et_Str = Me.cmbLay.Text


        ' Trim makes whitespace-only text count as empty.
        If Trim(et_Str).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim exists As Boolean = App.PathValidator.IsValidPath(et_Str, App.StringTable.Lookup(1586))
        If exists = False Then
            Me.labMessage.Text = App.StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Resultlayer
        Dim et_Str_out As String
        et_Str_out = Me.txtResult.Text


        If Trim(et_Str_out).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Erase-Layer
        Dim et_Str_refLayer As String
        et_Str_refLayer = Me.cmbRefLay.Text


        ' Reads cmbRefLay.Text directly, which holds the same value as et_Str_refLayer.
        If Trim(cmbRefLay.Text).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(89485)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim existsRefLayer As Boolean = App.PathValidator.IsValidPath(et_Str_refLayer, App.StringTable.Lookup(1586))
        If existsRefLayer = False Then
            Me.labMessage.Text = App.StringTable.Lookup(86895)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Only reached when every check passes.
        Me.labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as cmdInputLayer_Click with a polygon filter. Both buttons share inputDialogPath,
    ''' so either one's last folder becomes the other's start folder.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim fullFeatureName As String
            Dim item As GeoCore.GeoFileItem
            Dim et_Dlg_I As New GeoCore.Tools.ValbeLix
            Dim tst As String = App.AppGlobals.Settings.inputDialogPath
            et_Dlg_I.SetPath(tst)
            'Dialog soll nur Polygon-Layer anzeigen
            et_Dlg_I.Filter = AddressOf geoTypeFilter_RefLayer

            'Ruft den Dialog auf
            et_Dlg_I.ShowDialog()

            'Filename ermitteln
            item = et_Dlg_I.GeoFileItem
            If item Is Nothing Then
                Exit Sub
            End If
            fullFeatureName = item.FullFeatureName

            'Girdpath ins Setting eintragen
            If item.FileType = GeoCore.GeoFileType.Shapefile Then
                App.AppGlobals.Settings.inputDialogPath = item.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(item.FullFileName)
            End If

            'Eintrag hinzufügen
            Me.cmbRefLay.Items.Add(fullFeatureName)
            ' The added entry is last, so Count - 1 selects it.
            Dim lIndex As Integer = Me.cmbRefLay.Items.Count - 1

            'Eintrag auswählen
            Me.cmbRefLay.SelectedIndex = lIndex

            'Check
            CheckSettings()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Matches lisRefLay, so only polygons can be browsed as erase layers.
    ''' </summary>
    Private Function geoTypeFilter_RefLayer(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Changes to the erase layer revalidate the form like the other two inputs.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.TextChanged
        CheckSettings()
    End Sub

End Class
