' A Windows Forms wizard that gathers a polyline source layer, an output location, an optional
' polygon reference layer and a fuzzy tolerance, then passes them to CYVOVOOutRun.BuildPolygons.
' The source combo is filled from the workspace's polyline layers at construction, and the browse
' buttons append further layers chosen through ValbeLix dialogs, remembering the last folder in
' AppGlobals.Settings. A change to the source, result, reference or tolerance field reruns
' CheckStatus, the only place that enables or disables the Finish button. Finish validates again,
' runs the build, records or clears the result path in ResultStore, and reports through the shared
' ResultDialog before closing.
Option Explicit Off

Imports System.IO
Imports GeoCore
Imports GeoCore.Tools
Imports App

''' <summary>
''' Building polygons by lines
''' </summary>
Public Class BuildPolygonsWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up suffix; read only in the constructor to build
    ''' the help browser address.
    ''' </summary>
    Dim helpText As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LoadLayers to choose which workspace layers fill the source combo;
    ''' holds only Polyline.
    ''' </summary>
    Dim linesLayerList As List(Of GeoType)
    Dim polyLayerList As List(Of GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim s As String = StringTable.Lookup(26263) & helpText & StringTable.Lookup(92530)
        ' The help address is helpText wrapped between two looked-up strings.
        helpBrowser.Navigate(s)

        ' Both lists must exist before InitCmbSourceLay runs, since it passes linesLayerList to
        ' LoadLayers.
        linesLayerList = New List(Of GeoType)
        linesLayerList.Add(GeoType.Polyline)

        polyLayerList = New List(Of GeoType)
        polyLayerList.Add(GeoType.Polygon)

        labMessage.Text = String.Empty
        InitCmbSourceLay()
    End Sub

    ''' <summary>
    ''' Source lines
    ''' </summary>
    Private Sub CmdInputLayerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim layFullName As String
            Dim geoItem As GeoFileItem

            ' The dialog is modal; when the user picks nothing, GeoFileItem is Nothing and the
            ' form is left unchanged.
            Dim dialog As New ValbeLix
            Dim initialDir = AppGlobals.Settings.inputDialogPath
            dialog.SetPath(initialDir)
            dialog.Filter = AddressOf UserFilter
            dialog.ShowDialog() 'вызов диалога. Пользователь выбирает файлы
            geoItem = dialog.GeoFileItem

            If geoItem Is Nothing Then
                Exit Sub
            End If
            layFullName = geoItem.FullFeatureName
            ' A FileGDB path is remembered as is, while for other types only its directory is kept
            ' as the next starting folder.
            If geoItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' Selecting the new item changes cmbLay.Text, which fires CmbLayTextChanged (tolerance
            ' reset and CheckStatus) before the explicit CheckStatus below.
            cmbLay.Items.Add(layFullName)
            Dim index As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index

            CheckStatus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function UserFilter(ByVal info As FileItem) As Boolean
        ' The source browse dialog lists only polyline items.
        Return info.GeoItem.GeoType = GeoType.Polyline
    End Function

    Private Function OutputFileFilter(ByVal info As FileItem) As Boolean
        ' The save dialog accepts only file geodatabase or shapefile targets.
        Return (info.GeoItem.FileType = GeoFileType.FileGDB) Or (info.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    ''' <summary>
    ''' Result of building polygons
    ''' </summary>
    Private Sub CmdResultClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen once a source layer is named.
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(45380), , StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim grfile As String
            Dim grFileExists As Boolean
            Dim gdbLayerExists As Boolean
            Dim dialog As New ValbeLix
            Dim initialDir = AppGlobals.Settings.outputDialogPath
            dialog.SetPath(initialDir)
            dialog.Filter = AddressOf OutputFileFilter
            ' Save returns Nothing on cancel, and grfile then ends up empty.
            Dim geoItem As GeoFileItem = dialog.Save()
            If Not (geoItem Is Nothing) Then

                If geoItem.FileType = GeoFileType.FileGDB Then
                    ' For a geodatabase target the layer name is appended to the geodatabase path
                    ' with a looked-up separator.
                    grfile = geoItem.FullFileName & StringTable.Lookup(5310) & geoItem.LayerName
                    AppGlobals.Settings.outputDialogPath = geoItem.FullFileName
                Else
                    grfile = geoItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
                End If

                ' A target that already passes IsValidPath must also pass IsLayerFileValid;
                ' otherwise the user is told and grfile is emptied.
                gdbLayerExists = PathValidator.IsValidPath(grfile, StringTable.Lookup(1586))
                If gdbLayerExists Then
                    grFileExists = LayerService.IsLayerFileValid(grfile)
                    If grFileExists = False Then
                        Dim result As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & grfile)
                        grfile = String.Empty
                    End If
                End If
            Else
                grfile = String.Empty
            End If

            ' Even an empty grfile goes through BuildResultPath; writing txtResult fires
            ' TxtResultTextChanged and so CheckStatus.
            Dim shortName As String = LayerService.BuildResultPath(grfile)
            txtResult.Text = shortName

            CheckStatus()

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' Clearing the result box on any error leaves Finish disabled, because CheckStatus
            ' rejects an empty result.
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Finish wizard
    ''' </summary>
    Private Sub CmdFinishClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        ' The runner is created before validation, so it exists even when the wizard leaves early.
        Dim cyvovo As New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))

        Dim sourceLayerName As String = cmbLay.Text
        Dim resultName As String = txtResult.Text
        Dim message As String = String.Empty

        ' If the source fails CheckLayerSelection, the message is shown in the shared ResultDialog
        ' at this form's position and the wizard closes without building.
        Dim refdlg = InputValidator.CheckLayerSelection(sourceLayerName, message, String.Empty)
        If refdlg = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Dispose()
            Exit Sub
        End If

        Dim fuzzyDistance As Double
        ' A numeric entry is converted implicitly, e.g. " 0.5 " gives 0.5; empty or non-numeric
        ' text such as "abc" falls back to the layer's default tolerance.
        If IsNumeric(Trim(txtTolerance.Text)) Then
            fuzzyDistance = Trim(txtTolerance.Text)
        Else
            fuzzyDistance = LayerService.GetDefaultFuzzyTolerance(sourceLayerName)
        End If

        ' An empty reference text is passed on unchanged; CheckStatus treats the reference layer
        ' as optional.
        Dim refLayer As String = cmbRefLay.Text

        Dim result As Integer = cyvovo.BuildPolygons(sourceLayerName, resultName, fuzzyDistance, refLayer)

        ' Zero from BuildPolygons means success; any other value clears ResultStore.ResultPath and
        ' shows the error text.
        If result = 0 Then
            ResultStore.SaveResultPath(resultName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else    'Error
            ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        ' The result dialog opens modally at this form's top-left corner with the same owner, and
        ' the wizard closes only after it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Close()
        Dispose()

    End Sub

    ''' <summary>
    ''' Close dialog
    ''' </summary>
    Private Sub CmdCloseClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Source vector layer for build polygons
    ''' </summary>
    Private Sub CmbLaySelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Source layer changed: reset tolerance and check parameters
    ''' </summary>
    Private Sub CmbLayTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.TextChanged
        ' The tolerance is reset first, so choosing a new source replaces any typed tolerance with
        ' that layer's default.
        SetTolerance()
        CheckStatus()
    End Sub

    ''' <summary>
    ''' Result changed: check parameters
    ''' </summary>
    Private Sub TxtResultTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged
        CheckStatus()
    End Sub

    ''' <summary>
    ''' Message
    ''' </summary>
    Private Sub CheckStatus()
        ' Checks run in a fixed order and stop at the first failure with its message and Finish
        ' disabled: source named, source path valid, result named, then, only if typed, reference
        ' path valid and of the expected geometry type.
        Dim sourceLayerName As String = cmbLay.Text
        If Trim(sourceLayerName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45692)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim fileExists = PathValidator.IsValidPath(sourceLayerName, StringTable.Lookup(1586))
        If fileExists = False Then
            labMessage.Text = StringTable.Lookup(45737)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed only after the source passes, so it keeps the last valid
        ' layer's units otherwise.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(sourceLayerName)

        Dim grfile As String = txtResult.Text
        If Trim(grfile).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim refLayer As String = cmbRefLay.Text

        ' A blank reference skips both reference checks.
        If Trim(cmbRefLay.Text).Length > 0 Then

            Dim refFileExists = PathValidator.IsValidPath(refLayer, StringTable.Lookup(1586))
            If refFileExists = False Then
                labMessage.Text = StringTable.Lookup(92394)
                cmdFinish.Enabled = False
                Exit Sub
            End If

            Dim refGeomType As String = LayerService.GetLayerGeoType(refLayer)
            If refGeomType <> StringTable.Lookup(10046) Then
                labMessage.Text = StringTable.Lookup(92453)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Reached only when every check above passed.
        labMessage.Text = String.Empty
        cmdFinish.Enabled = True
    End Sub

    Private Sub TxtToleranceTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        ' The tolerance itself is not validated here; its change just reruns the other checks.
        CheckStatus()
    End Sub

    Private Sub TxtToleranceKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb = DirectCast(sender, TextBox)
        Dim num = e.KeyChar
        ' FilterKeyChar decides whether the key is suppressed, since a True Handled value stops
        ' the character from reaching the box.
        e.Handled = NativeMethods.FilterKeyChar(tb, num, False)
    End Sub

    ''' <summary>
    ''' Add line layers to the source combo box
    ''' </summary>
    Private Sub InitCmbSourceLay()
        ' The returned Collection is 1-based. Any load error is shown in a message box, leaving
        ' the list partly filled or empty.
        Dim items As Collection = New Collection

        Try
            items = LayerService.LoadLayers(linesLayerList)
            ' A Nothing or empty collection leaves the combo without preloaded layers.
            If Not (items Is Nothing) Then
                Dim cnt As Integer = items.Count
                If cnt > 0 Then
                    For i As Integer = 1 To cnt
                        cmbLay.Items.Add(items(i))
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CmdRefLayerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefLayer.Click
        Try
            Dim layFullName As String
            Dim geoItem As GeoFileItem

            Dim dialog As New ValbeLix
            Dim initialDir = AppGlobals.Settings.inputDialogPath
            dialog.SetPath(initialDir)
            ' The reference browse shares inputDialogPath with the source browse but lists only
            ' polygon items.
            dialog.Filter = AddressOf OutputLayerFilter
            dialog.ShowDialog() 'вызов диалога. Пользователь выбирает файлы
            geoItem = dialog.GeoFileItem

            If geoItem Is Nothing Then
                Exit Sub
            End If
            layFullName = geoItem.FullFeatureName
            If geoItem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoItem.FullFileName)
            End If

            ' Selecting the added item fires RefLayTextChanged, so CheckStatus runs twice here.
            cmbRefLay.Items.Add(layFullName)
            Dim index As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = index

            CheckStatus()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function OutputLayerFilter(ByVal Info As FileItem) As Boolean
        Return Info.GeoItem.GeoType = GeoType.Polygon
    End Function

    Private Sub RefLaySelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub

    Private Sub RefLayTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRefLay.TextChanged
        CheckStatus()
    End Sub

    ''' <summary>
    ''' Get tolerance from source layer
    ''' </summary>
    Private Sub SetTolerance()
        Dim sourceLayerName As String = cmbLay.Text
        ' A blank or invalid source leaves the current tolerance text untouched.
        If Trim(sourceLayerName).Length = 0 Then
            Exit Sub
        End If
        Dim fileExists = PathValidator.IsValidPath(sourceLayerName, StringTable.Lookup(1586))
        If fileExists = False Then
            Exit Sub
        End If

        txtTolerance.Text = LayerService.GetDefaultFuzzyTolerance(sourceLayerName).ToString
    End Sub

    Private Sub CmbResetFuzzyClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmbResetFuzzy.Click
        ' Restores the current source's default tolerance; the text change then reruns
        ' CheckStatus.
        SetTolerance()
    End Sub
End Class
