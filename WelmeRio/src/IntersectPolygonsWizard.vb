' A Windows form that gathers an input polygon layer, a reference polygon layer and an output
' path, then runs a polygon intersection and reports the outcome. At construction, the layer
' service fills both combo boxes with polygon layers. The browse buttons can append further layers
' picked through a file dialog that lists only polygon items, and the output button fills the
' result box through a save dialog. CheckRequiredEntries runs after each of these changes and
' enables Finish only when all three entries are present and both layers pass path validation.
' Finish validates the selection once more, runs the intersection, records the result path when it
' succeeds, and shows the shared result dialog before the wizard closes.
Imports GeoCore
Imports GeoCore.Tools

Public Class IntersectPolygonsWizard
    ''' <summary>
    ''' The help folder is the workspace directory path joined directly to a string-table entry; the
    ''' constructor appends a file name to it.
    ''' </summary>
    Private _HelpDir As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Private _GeoTypes1 As List(Of GeoType)
    Private _GeoTypes2 As List(Of GeoType)
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim uriHelp As String = "file:///" & _HelpDir & App.StringTable.Lookup(87183)
        helpBrowser.Navigate(uriHelp)

        ' Each list holds only Polygon, so both combo boxes start with polygon layers only; there
        ' is one list per combo box.
        _GeoTypes1 = New List(Of GeoType)
        _GeoTypes1.Add(GeoCore.GeoType.Polygon)
        _GeoTypes2 = New List(Of GeoType)
        _GeoTypes2.Add(GeoCore.GeoType.Polygon)
        Me.labMessage.Text = ""
        LoadLayers()
        LoadRefLayers()
    End Sub
    Private Sub LoadLayers()
        ' The empty Collection is replaced by the service result. A Nothing or empty result leaves
        ' the combo untouched. VB Collections are 1-based, so the loop runs from 1 to Count. An
        ' exception is shown in a message box, and any items added before it stay in the combo.
        Dim ALayer As Collection = New Collection
        Try
            ALayer = App.LayerService.LoadLayers(_GeoTypes1)
            If Not ALayer Is Nothing Then
                If ALayer.Count > 0 Then
                    Dim J As Integer
                    For J = 1 To ALayer.Count
                        Me.cmbLay.Items.Add(ALayer(J))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub LoadRefLayers()
        ' Same loading steps as LoadLayers, but this one fills the reference combo from the second
        ' type list.
        Dim ALayer As Collection = New Collection
        Try
            ALayer = App.LayerService.LoadLayers(_GeoTypes2)
            If Not ALayer Is Nothing Then
                If ALayer.Count > 0 Then
                    Dim J As Integer
                    For J = 1 To ALayer.Count
                        Me.cmbRefLay.Items.Add(ALayer(J))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim FeatureName As String
            Dim FileDialog As New ValbeLix
            ' The dialog opens at the last input location kept in the shared settings, and the
            ' reference-layer browse button uses the same setting.
            Dim fName As String = App.AppGlobals.Settings.inputDialogPath
            Dim gItem As GeoCore.GeoFileItem

            FileDialog.SetPath(fName)
            ' The filter delegate keeps only items whose GeoType is Polygon.
            FileDialog.Filter = AddressOf Me.IsPolygon
            FileDialog.ShowDialog()
            gItem = FileDialog.GeoFileItem
            ' A Nothing item means the dialog returned no selection, and the method leaves
            ' everything unchanged.
            If (gItem Is Nothing) Then
                Exit Sub
            Else
                FeatureName = gItem.FullFeatureName
            End If

            ' For a file geodatabase the geodatabase path itself is remembered. Otherwise the
            ' containing folder is kept, so C:\data\parcels.shp stores C:\data.
            If gItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = gItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gItem.FullFileName)
            End If

            ' The new name is appended and then selected by index Count - 1, which makes it the
            ' combo's current text.
            Me.cmbLay.Items.Add(FeatureName)
            Dim j As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = j

            ' TextChanged fires only when the text actually differs, so the check is called
            ' explicitly as well.
            Me.CheckRequiredEntries()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function IsPolygon(ByVal item As Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoCore.GeoType.Polygon)
    End Function
    ''' <summary>
    ''' Accepts only FileGDB and Folder items, so the save dialog offers containers to write into.
    ''' </summary>
    Private Function IsShp(ByVal item As Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB Or item.GeoItem.FileType = GeoFileType.Folder)
    End Function
    Private Sub OpenResultDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try
            ' An input layer must be chosen before an output location can be set.
            If Me.cmbLay.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(45380), , App.StringTable.Lookup(10131))
                Exit Sub
            End If

            Dim sFile As String
            Dim gfi As GeoCore.GeoFileItem
            Dim FileDialog As New ValbeLix
            Dim FilePath As String = App.AppGlobals.Settings.outputDialogPath
            FileDialog.SetPath(FilePath)
            FileDialog.Filter = AddressOf Me.IsShp
            ' Save returns Nothing when no target is chosen, and the Else branch then empties
            ' sFile.
            gfi = FileDialog.Save

            If Not gfi Is Nothing Then
                ' Inside a geodatabase the output is named by feature name and the geodatabase
                ' path is remembered. Otherwise the full file name is used and its folder is
                ' remembered.
                If gfi.FileType = GeoFileType.FileGDB Then
                    sFile = gfi.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                Else
                    sFile = gfi.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gfi.FullFileName)
                End If

                Dim bRes As Boolean
                Dim bExists As Boolean

                ' The layer file is checked only after the path passes validation. A failed file
                ' check shows a message and empties sFile, while a failed path check leaves sFile
                ' as it was.
                bRes = App.PathValidator.IsValidPath(sFile, App.StringTable.Lookup(1586))
                If bRes = True Then

                    bExists = App.LayerService.IsLayerFileValid(sFile)
                    If bExists = False Then
                        Dim mRes As MsgBoxResult = MsgBox(App.StringTable.Lookup(45431) & sFile)
                        sFile = String.Empty
                    End If
                End If

            Else
                sFile = String.Empty
            End If

            ' Whatever sFile holds at this point, empty included, goes through BuildResultPath
            ' into the result box. Changing that text raises TextChanged, which re-runs the check.
            Dim OgrTable As String = App.LayerService.BuildResultPath(sFile)
            Me.txtResult.Text = OgrTable

            Me.CheckRequiredEntries()

        Catch ex As Exception
            ' On any exception the result box is cleared, so Finish cannot stay enabled with a
            ' stale output.
            Dim mRes As MsgBoxResult = MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        ' The runner is created before validation, and the failure branch does not use it.
        Dim GWP As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim InputLayer As String = Me.cmbLay.Text
        Dim RefLayer As String = Me.cmbRefLay.Text
        Dim OutputLayer As String = Me.txtResult.Text
        Dim Msg As String = ""
        ' CheckLayerSelection reports problems through Msg. On failure that text is shown in the
        ' result dialog and the wizard closes without running the intersection.
        Dim Res As Boolean = App.InputValidator.CheckLayerSelection(InputLayer, Msg, RefLayer)
        If Res = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = Msg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            Dim DR As DialogResult
            DR = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim KeepOnly As Boolean = Me.chkForce.Checked
        ' A return value of 0 is treated as success and the output path is saved. Any other value
        ' clears the stored result path and selects the failure message.
        Dim intRes As Integer = GWP.IntersectPolygons(InputLayer, RefLayer, OutputLayer, KeepOnly)
        If intRes = 0 Then
            App.ResultStore.SaveResultPath(OutputLayer)
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If

        ' The shared result dialog opens at this form's top-left corner and takes the same owner,
        ' so it stays tied to the main window after the wizard closes.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        Dim DResult As DialogResult
        DResult = App.AppContext.MainForms.ResultDialog.ShowDialog()

        ' The wizard is closed and disposed only after the modal result dialog returns.
        Me.Close()
        Me.Dispose()
        Exit Sub
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub cmbLay_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        Me.CheckRequiredEntries()
    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        Me.CheckRequiredEntries()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order: input, then output, then reference. The first failure sets its
    ''' message and disables Finish. For example, a valid input with empty output and reference
    ''' shows the output message. Only when all checks pass is the message cleared and Finish
    ''' enabled.
    ''' </summary>
    Private Sub CheckRequiredEntries()
        Dim InputLayer As String = Me.cmbLay.Text
        ' Trim makes whitespace-only text count as empty.
        If Trim(InputLayer).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45692)
            Me.cmdFinish.Enabled = False
            Exit Sub
        Else
            ' Layer names go through the same path validator and string-table argument that the
            ' output dialog uses.
            Dim bExists As Boolean = App.PathValidator.IsValidPath(InputLayer, App.StringTable.Lookup(1586))
            If bExists = False Then
                Me.labMessage.Text = App.StringTable.Lookup(45737)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Dim OutputLayer As String = Me.txtResult.Text
        If Trim(OutputLayer).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(45796)
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim RefLayer As String = Me.cmbRefLay.Text
        ' The reference layer is checked last, after the output box, and goes through the same
        ' validator as the input layer.
        If Trim(Me.cmbRefLay.Text).Length = 0 Then
            Me.labMessage.Text = App.StringTable.Lookup(87134)
            Me.cmdFinish.Enabled = False
            Exit Sub
        Else
            Dim bExists As Boolean = App.PathValidator.IsValidPath(RefLayer, App.StringTable.Lookup(1586))
            If bExists = False Then
                Me.labMessage.Text = App.StringTable.Lookup(86608)
                Me.cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        Me.labMessage.Text = String.Empty
        Me.cmdFinish.Enabled = True
    End Sub
    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim FeatureName As String
            Dim FileDialog As New ValbeLix
            Dim fName As String = App.AppGlobals.Settings.inputDialogPath
            Dim gItem As GeoCore.GeoFileItem
            FileDialog.SetPath(fName)
            ' IsPolygon1 applies the same Polygon test as IsPolygon.
            FileDialog.Filter = AddressOf Me.IsPolygon1
            FileDialog.ShowDialog()
            gItem = FileDialog.GeoFileItem
            If (gItem Is Nothing) Then
                Exit Sub
            Else
                FeatureName = gItem.FullFeatureName
            End If

            If gItem.FileType = GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = gItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gItem.FullFileName)
            End If

            ' Just as with the input combo, the picked reference layer is appended and selected,
            ' and the same input-location setting is updated.
            Me.cmbRefLay.Items.Add(FeatureName)
            Dim j As Integer = Me.cmbRefLay.Items.Count - 1
            Me.cmbRefLay.SelectedIndex = j

            Me.CheckRequiredEntries()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function IsPolygon1(ByVal item As Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoCore.GeoType.Polygon)
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Edits to either combo or to the result box all lead back to CheckRequiredEntries, so the
    ''' Finish state follows every change.
    ''' </summary>
    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        Me.CheckRequiredEntries()
    End Sub
End Class
