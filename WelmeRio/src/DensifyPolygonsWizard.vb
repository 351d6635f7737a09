' Lets the user pick a polygon layer, choose where to write the result and enter a positive
' tolerance, then runs DensifyPolygons from AlneRix.CYVOVOOutRun on them. The combo box of source
' layers is filled at construction with the workspace's polygon layers, and more can be added
' through the ValbeLix browse dialog. The result path is chosen through the same dialog in save
' mode. Every change to the source text, result text or tolerance calls ActiveButton, the only
' place that enables cmdFinish. After a run, the shared result dialog is shown at the wizard's
' position and the wizard closes.
Imports System.IO
Imports GeoCore
Imports GeoCore.Tools


Public Class DensifyPolygonsWizard

    ''' <summary>
    ''' Path of the help page, built from the workspace directory before InitializeComponent; the
    ''' constructor opens it in helpBrowser.
    ''' </summary>
    Dim mHelpFile As String

    ''' <summary>
    ''' Geometry types passed to LoadLayers; it holds only Polygon, so the combo box is filled with
    ''' polygon layers.
    ''' </summary>
    Private mSelectableGeoTypes As List(Of GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        ' Add any initialization after the InitializeComponent() call.

        ' Add initialization code.
        mHelpFile = App.AppContext.Workspace.Info.DirectoryPath + "Help\Help_RUS.htm"
        InitializeComponent()

        'Activate browse
        Dim tmps As String = "file:\\" + mHelpFile + "#DensifyPolygons"
        ' The #DensifyPolygons fragment makes the browser jump to that section of the help page.
        helpBrowser.Navigate(tmps)

        'Add selectable geo types 
        mSelectableGeoTypes = New List(Of GeoType)
        ' Must be filled before AddInputLayerToList runs below, since that call reads this list.
        mSelectableGeoTypes.Add(GeoType.Polygon)

        'Active entry
        labMessage.Text = ""

        'Add layer in list
        AddInputLayerToList()

    End Sub

    ''' <summary>
    ''' Browses for a polygon layer, adds its full feature name to the combo box, selects it and
    ''' remembers the folder for the next browse.
    ''' </summary>
    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            'Create the dialog instance.
            Dim valbeLix As New ValbeLix()

            'Get last folder
            Dim lastPath As String = App.AppGlobals.Settings.inputDialogPath

            'Set path
            valbeLix.SetPath(lastPath)

            'Set filter layer
            valbeLix.Filter = New Predicate(Of FileItem)(AddressOf CheckItemInputLayer) 'Acitivate filter

            'Show the dialog.
            valbeLix.ShowDialog()

            'Get selected 
            Dim gItem As GeoFileItem = valbeLix.GeoFileItem
            ' A cancelled dialog leaves the list and settings unchanged.
            If gItem Is Nothing Then Exit Sub

            'Full layer name 
            Dim schemeALayer As String = gItem.FullFeatureName

            'Memorize the path 
            If gItem.FileType = GeoFileType.FileGDB Then
                ' For a file geodatabase the full file name is itself the folder to reopen, so it
                ' is stored whole; other types store the containing directory.
                App.AppGlobals.Settings.inputDialogPath = gItem.FullFileName 'Save directory name
            Else
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(gItem.FullFileName) 'Save file Name
            End If

            'Add in list
            cmbLay.Items.Add(schemeALayer)
            ' Selecting the last index picks the item just added: with three items already
            ' present, Count becomes 4 and index 3 is selected.
            Dim itemCount As Integer = cmbLay.Items.Count - 1 'First value is 0 
            cmbLay.SelectedIndex = itemCount

            ActiveButton()
        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Browse filter: only polygon items are offered as input.
    ''' </summary>
    Private Function CheckItemInputLayer(ByVal item As FileItem) As Boolean

        Return (item.GeoItem.GeoType = GeoType.Polygon)

    End Function

    ''' <summary>
    ''' Save filter: only file geodatabase or shapefile targets are offered.
    ''' </summary>
    Private Function CheckItemOutlayer(ByVal item As FileItem) As Boolean

        Return (((item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.Shapefile)))

    End Function

    ''' <summary>
    ''' Chooses the output location and needs a source layer first. The name built from the chosen
    ''' item goes through LayerService.BuildResultPath and is shown in txtResult, whose TextChanged
    ''' runs ActiveButton.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            'Saving file result
            If cmbLay.Text = String.Empty Then
                MsgBox(CStr("Не определен слой-источник"), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub 'Exit
            End If

            'Create the dialog instance.
            Dim valbeLix As New ValbeLix()

            'Get last folder
            Dim lastPath As String = App.AppGlobals.Settings.outputDialogPath

            'Set path
            valbeLix.SetPath(lastPath)

            'Set filter layer
            valbeLix.Filter = New Predicate(Of FileItem)(AddressOf CheckItemOutlayer) 'Acitivate filter

            'Show the Save dialog.

            Dim gItem As GeoFileItem = valbeLix.Save()
            Dim fName As String
            ' When the save dialog returns nothing, fName stays empty and BuildResultPath is still
            ' called with it.
            If gItem IsNot Nothing Then
                'Get Name
                If gItem.FileType = GeoFileType.FileGDB Then
                    ' In a file geodatabase the output is a layer inside the database folder, so
                    ' the layer name is appended as a path segment: "C:\work\a.gdb" with layer
                    ' "dense" gives "C:\work\a.gdb\dense".
                    fName = gItem.FullFileName + "\" + gItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = gItem.FullFileName 'Serialize path
                Else
                    fName = gItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(gItem.FullFileName)
                End If

                ' IsLayerFileValid is consulted only when IsValidPath accepts the name; a False
                ' result there shows a message and clears fName before BuildResultPath.
                If App.PathValidator.IsValidPath(fName, App.StringTable.Lookup(1586)) = True Then

                    Dim rDel As Boolean = App.LayerService.IsLayerFileValid(fName)
                    If Not rDel Then
                        MsgBox(CStr("Can not delete file " + fName))
                        fName = String.Empty
                    End If

                End If
            Else
                fName = String.Empty
            End If

            Dim resName As String = App.LayerService.BuildResultPath(fName)

            'View result
            txtResult.Text = resName

            ActiveButton()

        Catch Ex As Exception
            MsgBox(Ex.Message)
            ' Clearing the result box on failure also disables Finish through its TextChanged
            ' handler.
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Runs the operation. The source is checked again with InputValidator; on failure its message
    ''' is shown in the result dialog and the wizard closes without running.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        Dim geoRun As New AlneRix.CYVOVOOutRun(True, CStr("DensifyPolygons"))

        Dim inpPath As String = cmbLay.Text 'Get source
        Dim resPath As String = txtResult.Text 'Get result 
        Dim msg As String = ""

        If App.InputValidator.CheckLayerSelection(inpPath, msg, "") = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = msg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' The tolerance text has already passed ActiveButton's numeric and positive checks, since
        ' Finish is enabled only after those checks pass.
        Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)
        Dim standAlone As Boolean = chkStandAlone.Checked
        ' A return of zero means success; any other value is handled as a failure.
        Dim validRes As Integer = geoRun.DensifyPolygons(inpPath, resPath, tolerance, standAlone) 'Execute method

        ' On success the result path is stored; otherwise the store's ResultPath is reset to an
        ' empty string.
        If validRes = 0 Then
            'Add path to workspace
            App.ResultStore.SaveResultPath(resPath)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Geo validation run successfully"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = CStr("Error GeoValid processing. Result others to workspace")
        End If


        ' The result dialog opens at the wizard's top-left corner with the same owner; the wizard
        ' closes and disposes itself only after that modal dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Source, result and tolerance edits all re-run ActiveButton, so the Finish state always
    ''' follows the current inputs.
    ''' </summary>
    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ActiveButton()
    End Sub


    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        ActiveButton()
    End Sub

    ''' <summary>
    ''' Checks in order: source not blank, source accepted by IsValidPath, result not blank, then
    ''' tolerance numeric and above zero. The first failure writes its message to labMessage,
    ''' disables Finish and stops. Only when all checks pass is the message cleared and Finish
    ''' enabled.
    ''' </summary>
    Private Sub ActiveButton()

        'Active button

        Dim inpLayer As String = cmbLay.Text
        If Trim(inpLayer).Length = 0 Then
            labMessage.Text = "Input layer not setted"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If (App.PathValidator.IsValidPath(inpLayer, App.StringTable.Lookup(1586)) = False) Then 'Check exists layer
            labMessage.Text = "Input layer not exists"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim outLayer As String = txtResult.Text
        If Trim(outLayer).Length = 0 Then
            labMessage.Text = "Result layer not setted"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed only once source and result are both set, showing the
        ' linear units of the source layer's spatial reference.
        lblUnits.Text = App.LayerService.GetLayerSrefLinearUnits(inpLayer)

        If IsNumeric(Trim(txtTolerance.Text)) = True Then 'Check valid value 
            Dim tolerance As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            ' Zero and negatives are rejected: "0" and "-1.5" disable Finish, while "0.5" passes.
            If tolerance <= 0 Then
                labMessage.Text = "Некорректное значение величины отклонения"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else 'Not numeric
            labMessage.Text = "Некорректное значение величины отклонения"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True 'Active 

    End Sub

    Private Sub AddInputLayerToList()

        'Add input layer in list
        Dim listLayer As New Collection
        ' Any failure while loading leaves the list holding whatever was added before it; the
        ' error is shown in a message box.
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop below runs from 1
            ' to Count.
            listLayer = App.LayerService.LoadLayers(mSelectableGeoTypes)
            If listLayer IsNot Nothing Then 'Add in list item
                If listLayer.Count > 0 Then
                    Dim indx As Integer
                    For indx = 1 To listLayer.Count
                        cmbLay.Items.Add(listLayer.Item(indx))
                    Next indx
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each key typed into the tolerance box goes through FilterKeyChar; a True result marks the
    ''' key handled, so it is not entered into the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim _sender As System.Windows.Forms.TextBox
        _sender = DirectCast(sender, System.Windows.Forms.TextBox)
        Dim _Chr As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(_sender, _Chr, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ActiveButton()
    End Sub
End Class
