' A wizard form that takes an input layer (polygon, polyline or point), an output layer and an
' orientation choice, and passes them to CYVOVOOutRun.FeaturesToRectangles. The constructor shows
' the help page and fills the input combo with previously used layers. The two browse buttons fill
' the input combo and the result text box. Every change to either field runs CheckGui, which
' enables Finish only when both are usable. Finish runs the conversion, shows the shared result
' dialog and disposes the form, while the folders last used in the dialogs are kept in
' AppGlobals.Settings for the next run.
Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports App

Public Class FeaturesToBoundingRectanglesWizard
    ''' <summary>
    ''' This field initializer runs before the constructor body, so the workspace must already be
    ''' open when the form is created.
    ''' </summary>
    Private geoWizPath As String = App.AppContext.Workspace.Info.DirectoryPath & ETG_HELP_PATH

    ''' <summary>
    ''' The geometry kinds used to filter the layer history; they match the kinds FilterGeoItem
    ''' accepts in the browse dialog.
    ''' </summary>
    Private geoTypes As List(Of GeoType)

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' The help address is HELP_HEADER, then the workspace help folder, then the page name,
        ' joined with no separator.
        Dim helpFilePath As String = HELP_HEADER & geoWizPath & HELP_FEATURES_TO_BOUNDING_RECTANGLES
        helpBrowser.Navigate(helpFilePath)

        'Список типов слоёв для загрузки
        geoTypes = New Generic.List(Of GeoType)
        ' Passed to LoadLayers in LoadListOfPrevLayers, so only layers of these three kinds reach
        ' the combo.
        geoTypes.Add(GeoType.Polygon)
        geoTypes.Add(GeoType.Polyline)
        geoTypes.Add(GeoType.Point)

        'Обнуляем сообщение
        labMessage.Text = ""

        'Загружаем список используемых слоев
        LoadListOfPrevLayers()
    End Sub

    ''' <summary>
    ''' Lets the user browse for an input layer, appends its full feature name to the combo, selects
    ''' it and remembers where it came from.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ' Получение слоя для добавления в комбо-бокс - входной слой
            Dim fileDialog As New ValbeLix
            Dim path As String = AppGlobals.Settings.inputDialogPath

            fileDialog.SetPath(path)
            fileDialog.Filter = New Predicate(Of FileItem)(AddressOf FilterGeoItem)

            Dim dlgRes As System.Windows.Forms.DialogResult = fileDialog.ShowDialog
            Dim sg1 As GeoFileItem = fileDialog.GeoFileItem

            ' A dialog closed without a choice gives Nothing, which leaves the combo and the saved
            ' path unchanged.
            If sg1 Is Nothing Then Exit Sub

            Dim fullName As String = sg1.FullFeatureName

            ' Получение пути к папке или к gdb, чтобы сохранить для последующего использования
            If sg1.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = sg1.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(sg1.FullFileName)
            End If

            ' The new name is always appended last, so the last index selects it and makes it the
            ' layer that Finish reads from cmbLay.Text.
            Dim idx As Integer = Me.cmbLay.Items.Add(fullName)
            idx = Me.cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = idx

            CheckGui()

        Catch ex As Exception
            ' Any failure is only reported; steps already done, such as an updated saved path,
            ' stay in effect.
            MsgBox(ex.Message, vbOKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Browse filter for the input dialog: an item is listed only if its geometry is polygon,
    ''' polyline or point.
    ''' </summary>
    Private Function FilterGeoItem(ByVal f As FileItem) As Boolean
        Select Case f.GeoItem.GeoType
            Case GeoType.Polygon, GeoType.Polyline, GeoType.Point
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Browse filter for the output dialog: only geodatabase and MapInfo items are offered.
    ''' </summary>
    Private Function FilterTabFileItem(ByVal f As FileItem) As Boolean
        Select Case f.GeoItem.FileType
            Case GeoFileType.FileGDB, GeoFileType.MapInfo
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Asks for an output location once an input is chosen, builds its full name, checks it, and
    ''' puts the name given by BuildResultPath into txtResult.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' Without an input layer the output dialog is not opened at all.
            If Me.cmbLay.Text = String.Empty Then
                Dim r As MsgBoxResult = MsgBox(GW_GROUP_SELECT_MESSAGE, vbOKOnly, "Prost")
                Exit Sub
            End If

            Dim fileDialog As New ValbeLix
            Dim path As String = AppGlobals.Settings.outputDialogPath

            fileDialog.SetPath(path)
            fileDialog.Filter = New Predicate(Of FileItem)(AddressOf FilterTabFileItem)

            Dim fileItem As GeoFileItem = fileDialog.Save

            Dim fullName As String
            Dim flagOvr, flagExist As Boolean

            ' A cancelled save dialog leaves an empty name, which still goes through
            ' BuildResultPath below.
            If Not (fileItem Is Nothing) Then
                If fileItem.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase output is named as the database path, then the container separator,
                    ' then the layer name.
                    fullName = fileItem.FullFileName & AppGlobals.LayerSign & fileItem.LayerName
                    AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    fullName = fileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fileItem.FullFileName)
                End If

                ' IsLayerFileValid runs only when IsValidPath returns True; if that check then
                ' fails, the name is reported and blanked. When IsValidPath returns False, the
                ' name is kept unchecked.
                flagOvr = PathValidator.IsValidPath(fullName, StringTable.Lookup(1586))
                If flagOvr Then
                    flagExist = LayerService.IsLayerFileValid(fullName)
                    If Not flagExist Then
                        Dim r As MsgBoxResult = MsgBox(GW_NO_GEOFEATURE & fullName)
                        fullName = String.Empty
                    End If
                End If
            Else
                fullName = String.Empty
            End If

            ' Setting txtResult also raises its TextChanged handler, so CheckGui runs here as well
            ' as through the explicit call.
            Dim res As String = LayerService.BuildResultPath(fullName)
            txtResult.Text = res
            Me.CheckGui()
        Catch ex As Exception
            ' Clearing the result on error makes CheckGui disable Finish.
            Dim r As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Checks the input, runs the conversion with the chosen orientation, records the outcome and
    ''' always ends by closing and disposing the wizard.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim gwOutW As New CYVOVOOutRun(True, GW_PROC_COMPLETED)

        Dim inLay As String = cmbLay.Text
        Dim outLay As String = txtResult.Text

        Dim tmp As String = ""
        ' When the selection is rejected, tmp receives the text shown in the result dialog, and
        ' the wizard closes without running.
        Dim isValid As Boolean = InputValidator.CheckLayerSelection(inLay, tmp, "")

        If Not isValid Then
            ' The result dialog is shared through MainForms; it is placed over this wizard and
            ' given the same owner.
            App.AppContext.MainForms.ResultDialog.labRes.Text = tmp
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            ' The form is disposed here and at the end of a run, so each use needs a new instance.
            Close()
            Dispose()
            Exit Sub
        End If

        ' This value stays in use when none of the three orientation options is checked.
        Dim orient As String = StringTable.Lookup(76212)

        If opOrient0.Checked Then
            orient = StringTable.Lookup(76241)
        ElseIf opOrient1.Checked Then
            orient = StringTable.Lookup(76270)
        ElseIf opOrient2.Checked Then
            orient = StringTable.Lookup(76293)
        End If

        ' Only a return of 0 counts as success; any other value takes the error branch.
        Dim res As Integer = gwOutW.FeaturesToRectangles(inLay, outLay, orient)

        If res = 0 Then
            ResultStore.SaveResultPath(outLay)
            App.AppContext.MainForms.ResultDialog.labRes.Text = ETG_OUTPUT_CREATED
        Else
            ' The stored path is cleared on failure so that a path from an earlier run is not
            ' kept.
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = ETG_WAS_ERROR
        End If

        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        ' The call is modal, so the wizard closes only after the result dialog is dismissed.
        Dim dlResult As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' This button closes the form but does not call Dispose itself, unlike Finish.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        CheckGui()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        CheckGui()
    End Sub

    ''' <summary>
    ''' Checks are made in a fixed order, and the first that fails sets the message and disables
    ''' Finish. For example, a valid input with an empty output shows GW_MUST_ENTER_OUTPUT_FILE.
    ''' </summary>
    Private Sub CheckGui()
        Dim inLay As String = Me.cmbLay.Text

        If Trim(inLay).Length = 0 Then
            labMessage.Text = GW_MUST_ENTER_POLYLAYER
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outLay As String = Me.txtResult.Text
        ' The input is checked with the same IsValidPath test and lookup string used for the
        ' output in cmdResult_Click.
        Dim flagOvr As Boolean = PathValidator.IsValidPath(inLay, StringTable.Lookup(1586))
        If Not flagOvr Then
            labMessage.Text = GW_NEED_OVERWRITE_POLYLAYER
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If Trim(outLay).Length = 0 Then
            labMessage.Text = GW_MUST_ENTER_OUTPUT_FILE
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Appends previously used layers of the geoTypes kinds to the input combo.
    ''' </summary>
    Private Sub LoadListOfPrevLayers()
        Dim prevList As New Collection
        Try
            'Загрузить список использованных слоёв
            prevList = LayerService.LoadLayers(geoTypes)

            If Not (prevList Is Nothing) Then
                If prevList.Count > 0 Then
                    Dim idx, iNum As Integer
                    iNum = prevList.Count
                    ' A VB Collection is 1-based, so the loop runs from 1 to Count.
                    For idx = 1 To iNum
                        Me.cmbLay.Items.Add(prevList.Item(idx))
                    Next
                End If
            End If
        Catch ex As Exception
            ' Failures are ignored, so the combo may stay empty or partly filled.
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Key press filter: the key is suppressed whenever FilterKeyChar returns True.
    ''' </summary>
    Private Sub CheckAsNumber(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tb, key, False)
    End Sub

    Private Sub TextBoxr1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckGui()
    End Sub
End Class

''' <summary>
''' The bare names FeaturesToBoundingRectanglesWizard reads (help page parts, messages, the licence
''' source): each gives its own name as text, as hidden strings give their keys.
''' </summary>
Friend Module BoundingRectanglesNames
    ''' <summary>
    ''' Appended to the workspace directory to form geoWizPath.
    ''' </summary>
    Friend Const ETG_HELP_PATH As String = "ETG_HELP_PATH"
    Friend Const HELP_HEADER As String = "HELP_HEADER"
    Friend Const HELP_FEATURES_TO_BOUNDING_RECTANGLES As String = "HELP_FEATURES_TO_BOUNDING_RECTANGLES"
    Friend Const GW_GROUP_SELECT_MESSAGE As String = "GW_GROUP_SELECT_MESSAGE"
    Friend Const GW_NO_GEOFEATURE As String = "GW_NO_GEOFEATURE"
    Friend Const GW_PROC_COMPLETED As String = "GW_PROC_COMPLETED"
    Friend Const GW_MUST_ENTER_POLYLAYER As String = "GW_MUST_ENTER_POLYLAYER"
    Friend Const GW_NEED_OVERWRITE_POLYLAYER As String = "GW_NEED_OVERWRITE_POLYLAYER"
    Friend Const GW_MUST_ENTER_OUTPUT_FILE As String = "GW_MUST_ENTER_OUTPUT_FILE"
    Friend Const ETG_OUTPUT_CREATED As String = "ETG_OUTPUT_CREATED"
    Friend Const ETG_WAS_ERROR As String = "ETG_WAS_ERROR"
End Module
