' Runs a dialog that removes exact duplicates from a vector layer: the user picks an input layer,
' an optional reference layer and an output path, and Finish starts the removal. The constructor
' opens the help page and loads candidate layers into both combo boxes. The browse buttons and
' text-change handlers all lead into checkFinishState, which keeps Finish disabled and shows a
' message until the choices are consistent. That check also records the input layer's geometry
' type in _gDbType, which the reference browse filter reads, so the reference dialog offers
' nothing until a valid input layer is set.
Imports System.IO

Public Class RemoveExactDuplicatesWizard
    Private _path As String

    Sub New()
        ' The help page path is built from the application folder before InitializeComponent, but
        ' it can only be navigated after that call has created helpBrowser.
        _path = My.Application.Info.DirectoryPath & "\Tools\WinTools\RemovingDuplicateVertex.htm"

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim uri As String = "file:///" & _path & "#removeexactdupl"
        ' The fragment after "#" opens the page at the section for this tool.
        helpBrowser.Navigate(uri)

        ' Both type lists must be filled before fillMif and fllDbRef, which pass them to
        ' LoadLayers; here they hold the same four geometry types.
        _inputTypes = New List(Of GeoCore.GeoType)
        _inputTypes.Add(GeoCore.GeoType.Point)
        _inputTypes.Add(GeoCore.GeoType.Multipoint)
        _inputTypes.Add(GeoCore.GeoType.Polygon)
        _inputTypes.Add(GeoCore.GeoType.Polyline)
        _outputTypes = New List(Of GeoCore.GeoType)
        _outputTypes.Add(GeoCore.GeoType.Point)
        _outputTypes.Add(GeoCore.GeoType.Multipoint)
        _outputTypes.Add(GeoCore.GeoType.Polygon)
        _outputTypes.Add(GeoCore.GeoType.Polyline)
        labMessage.Text = ""
        ' _gDbType starts empty, so IsVectorCompatibleRef rejects every item until
        ' checkFinishState has validated an input layer.
        _gDbType = String.Empty

        fillMif()
        fllDbRef()
    End Sub

    Private Sub fillMif()
        Dim actualMif As New Collection
        ' A failed load is shown in a message box, and the form still opens with an empty list.
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, hence the loop from 1 to
            ' Count; a Nothing or empty result leaves the combo box empty.
            actualMif = App.LayerService.LoadLayers(_inputTypes)

            If Not actualMif Is Nothing Then
                Select Case True
                    Case actualMif.Count > 0
                        Dim a As Integer = actualMif.Count
                        Dim b As Integer = 1
                        Dim c As Integer
                        For c = b To a Step 1
                            Dim i = cmbLay.Items.Add(actualMif.Item(c))
                        Next
                End Select
            End If
        Catch ex As Exception
            Dim a = MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the reference combo box in the same way from _outputTypes; items added before an
    ''' exception stay in the list.
    ''' </summary>
    Private Sub fllDbRef()
        Dim actualDbRef As New Collection
        Try
            actualDbRef = App.LayerService.LoadLayers(_outputTypes)

            If Not actualDbRef Is Nothing Then
                Select Case True
                    Case actualDbRef.Count > 0
                        Dim a As Integer = actualDbRef.Count
                        Dim b As Integer = 1
                        Dim c As Integer
                        For c = b To a Step 1
                            cmbRefLay.Items.Add(actualDbRef.Item(c))
                        Next
                End Select
            End If
        Catch ex As Exception
            Dim a = MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the picked layer to the input combo box and selects it; selecting it also changes
    ''' cmbLay.Text, which clears the reference layer.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim dlgPath As String = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(dlgPath)
            fileDialog.Filter = AddressOf IsVectorCompatible
            Dim res As DialogResult = fileDialog.ShowDialog

            Dim fItem As GeoCore.GeoFileItem = fileDialog.GeoFileItem
            ' A Nothing item means nothing was picked, so the dialog result itself is never
            ' examined.
            If fItem Is Nothing Then Exit Sub

            Dim sPath As String = fItem.FullFeatureName
            ' For a file geodatabase the geodatabase path itself is remembered, so the next dialog
            ' opens inside it; for other types the containing folder is remembered. sPath is the
            ' feature name in both cases.
            If fItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fItem.FullFileName)
            End If

            ' The same path can be added again on each browse; existing entries are not checked.
            cmbLay.Items.Add(sPath)
            Dim lastIndex As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = lastIndex
            checkFinishState()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Filter for the input browse dialog; it accepts the same four geometry types that _inputTypes
    ''' loads.
    ''' </summary>
    Private Function IsVectorCompatible(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Point Or _
        item.GeoItem.GeoType = GeoCore.GeoType.Multipoint Or _
        item.GeoItem.GeoType = GeoCore.GeoType.Polygon Or _
        item.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function

    ''' <summary>
    ''' Filter for the save dialog; only file geodatabase and shapefile targets pass.
    ''' </summary>
    Private Function IsParamEqual(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or _
               item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox("не задан входной файл", , "Error")
                Exit Sub
            End If

            Dim sPath As String
            Dim filedial As New GeoCore.Tools.ValbeLix
            Dim ss As String = App.AppGlobals.Settings.outputDialogPath
            filedial.SetPath(ss)
            filedial.Filter = AddressOf IsParamEqual
            Dim gfi As GeoCore.GeoFileItem = filedial.Save()

            If Not gfi Is Nothing Then
                ' A geodatabase output is named by its feature name inside the geodatabase, and a
                ' shapefile output by its file path.
                If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                    sPath = gfi.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                Else
                    sPath = gfi.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(gfi.FullFileName)
                End If
                ' An existing output layer is kept only if IsLayerFileValid approves it; otherwise
                ' the path is blanked, so BuildResultPath receives an empty string just as when no
                ' item is chosen.
                Dim isHere As Boolean = App.PathValidator.IsValidPath(sPath)
                Dim isEqual As Boolean
                If isHere Then
                    isEqual = App.LayerService.IsLayerFileValid(sPath)
                    If Not isEqual Then
                        MsgBox("параметры не соответствуют выходному слою " & sPath)
                        sPath = String.Empty
                    End If
                End If

            Else
                sPath = String.Empty
            End If
            Dim resPath As String = App.LayerService.BuildResultPath(sPath)
            ' Setting the text raises txtResult_Changed, so the finish state is checked twice
            ' here.
            txtResult.Text = resPath
            checkFinishState()
        Catch exq As Exception
            MsgBox(exq.Message)
            ' Clearing the box on error makes txtResult_Changed disable Finish.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim cs As New AlneRix.CYVOVOOutRun(True, "Удаление точных дубликатов")
        Dim inLay As String = cmbLay.Text
        Dim refLay As String = cmbRefLay.Text
        Dim resLay As String = txtResult.Text


        Dim tstr As String = ""
        ' tstr is shown as the result text when the check fails; in that case the wizard reports
        ' it and closes without calling RemoveDuplicates.
        Dim checkExOut As Boolean = App.InputValidator.CheckLayerSelection(inLay, tstr, refLay)
        If checkExOut = False Then

            My.Forms.ResultDialog.labRes.Text = tstr

            ' The result dialog opens modally over the wizard's top-left corner with the same
            ' owner; the wizard is closed and disposed only after the dialog returns.
            My.Forms.ResultDialog.StartPosition = FormStartPosition.Manual
            My.Forms.ResultDialog.Left = Me.Left
            My.Forms.ResultDialog.Top = Me.Top
            My.Forms.ResultDialog.Owner = Owner
            My.Forms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If


        Dim result As Integer
        ' A return of 0 is treated as success; any other value takes the failure branch.
        result = cs.RemoveDuplicates(inLay, resLay, refLay)

        If result = 0 Then
            App.ResultStore.SaveResultPath(resLay)
            My.Forms.ResultDialog.labRes.Text = "удаление точных дубликатов выполнено"
        Else
            ' Clearing the stored path on failure means the path from an earlier run is not kept.
            App.ResultStore.ResultPath = ""
            My.Forms.ResultDialog.labRes.Text = "удаление точных дубликатов не выполнено, см. файл сообщений"
        End If

        My.Forms.ResultDialog.StartPosition = FormStartPosition.Manual
        My.Forms.ResultDialog.Left = Me.Left
        My.Forms.ResultDialog.Top = Me.Top
        My.Forms.ResultDialog.Owner = Owner
        My.Forms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Geometry types passed to LoadLayers: the input list fills cmbLay and the output list fills
    ''' cmbRefLay; both are assigned in the constructor before use.
    ''' </summary>
    Dim _inputTypes As List(Of GeoCore.GeoType)
    Dim _outputTypes As List(Of GeoCore.GeoType)

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The reference layer must match the input geometry type, so changing the input discards it;
    ''' clearing that text raises cmbRefLay_TextChanged, which runs another check.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        cmbRefLay.Text = ""
        checkFinishState()
    End Sub

    Private Sub txtResult_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        checkFinishState()
    End Sub

    ''' <summary>
    ''' Geometry-type string from GetLayerGeoType for the last validated input layer; it is cleared
    ''' when the input fails IsValidPath, compared with the reference layer's type, and read by
    ''' IsVectorCompatibleRef.
    ''' </summary>
    Private _gDbType As String

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure sets the message, disables Finish and
    ''' returns. Example: a valid point input, an output path, and a polygon reference give
    ''' different geometry strings, so the mismatch message appears and Finish stays off.
    ''' </summary>
    Private Sub checkFinishState()
        Dim inLay As String = cmbLay.Text

        If Trim(inLay).Length = 0 Then
            labMessage.Text = "не задан входной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim isToEtExist As Boolean = App.PathValidator.IsValidPath(inLay)
        If Not isToEtExist Then
            labMessage.Text = "входной слой не является слоем пространственной базы"
            _gDbType = String.Empty
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The type is stored before the output check, so the reference browse filter works even
        ' when no output has been chosen yet.
        _gDbType = App.LayerService.GetLayerGeoType(inLay)

        Dim resLay As String = txtResult.Text

        If Trim(resLay).Length = 0 Then
            labMessage.Text = "не задан выходной слой"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim refLay As String = cmbRefLay.Text
        ' The reference layer is optional; an empty or blank-only box skips both of its checks.
        If Trim(cmbRefLay.Text).Length > 0 Then

            Dim isToEtExistR As Boolean = App.PathValidator.IsValidPath(refLay)
            If Not isToEtExistR Then
                labMessage.Text = "контрольный слой не является слоем пространственной базы"
                cmdFinish.Enabled = False
                Exit Sub
            End If

            Dim gDbTypeR As String = App.LayerService.GetLayerGeoType(refLay)
            If gDbTypeR <> _gDbType Then
                labMessage.Text = "контрольный слой не соответствует входному слою"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Works like the input browse but filters with IsVectorCompatibleRef; it shares the
    ''' inputDialogPath setting, so both dialogs open at the last folder used by either.
    ''' </summary>
    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim fileDialog As New GeoCore.Tools.ValbeLix
            Dim dlgPath As String = App.AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(dlgPath)
            fileDialog.Filter = AddressOf IsVectorCompatibleRef
            Dim res As DialogResult = fileDialog.ShowDialog

            Dim fItem As GeoCore.GeoFileItem = fileDialog.GeoFileItem
            If fItem Is Nothing Then Exit Sub

            Dim sPath As String = fItem.FullFeatureName
            If fItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = fItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fItem.FullFileName)
            End If

            cmbRefLay.Items.Add(sPath)
            Dim lastIndex As Integer = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = lastIndex
            checkFinishState()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps _gDbType to one GeoType: if _gDbType equals PointGeoType, only Point items pass; an
    ''' empty or unrecognised type rejects every item.
    ''' </summary>
    Private Function IsVectorCompatibleRef(ByVal item As GeoCore.Tools.FileItem) As Boolean

        If _gDbType = String.Empty Then Return False

        If _gDbType = App.ClassesDbVer100.PointGeoType Then
            Return item.GeoItem.GeoType = GeoCore.GeoType.Point
        End If

        If _gDbType = App.ClassesDbVer100.MultiPointGeoType Then
            Return item.GeoItem.GeoType = GeoCore.GeoType.Multipoint
        End If

        If _gDbType = App.ClassesDbVer100.PolygonGeoType Then
            Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
        End If

        If _gDbType = App.ClassesDbVer100.LineGeoType Then
            Return item.GeoItem.GeoType = GeoCore.GeoType.Polyline
        End If

        Return False
    End Function

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Typing or picking a reference layer re-runs the check, so a mismatched reference disables
    ''' Finish at once.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        checkFinishState()
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub
End Class
