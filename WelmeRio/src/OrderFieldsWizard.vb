' Runs a wizard form where the user picks an input layer, builds an ordered list of that layer's
' field names, chooses an output location and then runs a field-ordering operation. The
' constructor loads the help page and fills the layer combo from LayerService. Editing the layer
' text reloads the field combo, and picking a field appends it to the ordered list. Each change to
' the layer, the result path or the list calls setCmdFinish, which enables Finish only when every
' check passes. Finish joins the list into a semicolon-separated string, runs the operation,
' stores the result path on success and shows the shared result dialog before closing.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic
Imports AlneRix
Imports GeoCore
Imports App

Public Class OrderFieldsWizard
    ''' <summary>
    ''' Field initializers run before the constructor body, so this folder is fixed when the form is
    ''' created and is joined to the resource path with no separator added.
    ''' </summary>
    Dim htmlPath As String = App.AppContext.Workspace.Info.DirectoryPath & My.Resources.ResOrderFieldsWizard.OrderFieldsWizardPath
    Dim layerToOverwrite As Boolean = False
    ''' <summary>
    ''' Geometry types handed to LayerService.LoadLayers; it must be filled before loadLayers runs.
    ''' </summary>
    Dim featTypes As List(Of GeoType)
    Dim tabToSpareIndex, tabToSpareLeft As Integer

#Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim url As String = "file:///" & htmlPath & My.Resources.ResOrderFieldsWizard.FILE_HELP_CATEGORY_HTML
        helpBrowser.Navigate(url)
        featTypes = New List(Of GeoType)
        featTypes.Add(GeoType.Point)
        featTypes.Add(GeoType.Polyline)
        featTypes.Add(GeoType.Polyline)
        featTypes.Add(GeoType.Polygon)
        ' Starts with no message; setCmdFinish sets it later.
        labMessage.Text = ""
        Me.loadLayers()
    End Sub
#End Region

#Region "User Interface event"
    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            ''' CONSENTE DI SELEZIONARE UN LAYER DA FILE O DA DB (FILE ACCESSO DIRETTO )
            Dim efd As New GeoCore.Tools.ValbeLix
            ' The dialog opens at the last folder remembered for input, and the filter hides
            ' layers that are not point, polyline or polygon.
            Dim pathName As String = AppGlobals.Settings.inputDialogPath
            efd.SetPath(pathName)
            efd.Filter = New Predicate(Of Tools.FileItem)(AddressOf IsFeatTypeCorrect)
            Dim res As DialogResult = efd.ShowDialog
            Dim gfi As GeoFileItem = efd.GeoFileItem
            ' A cancelled dialog yields no item, and the form is left unchanged.
            If gfi Is Nothing Then Return
            Dim layName As String = gfi.FullFeatureName
            ' For a file geodatabase, the geodatabase path itself is remembered; for other files,
            ' the containing folder is, so the next dialog reopens in the same place.
            If gfi.FileType = GeoCore.GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = gfi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(gfi.FullFileName)
            End If
            ' Selecting the newly added name changes cmbLay.Text, which raises TextChanged and so
            ' reloads the fields and rechecks Finish.
            cmbLay.Items.Add(layName)
            Dim m As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = m
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function IsFeatTypeCorrect(ByVal fi As Tools.FileItem) As Boolean
        ' Used as the input dialog filter: true when the item's geometry is point, polyline or
        ' polygon.
        Return fi.GeoItem.GeoType = GeoType.Point Or _
               fi.GeoItem.GeoType = GeoType.Polyline Or _
               fi.GeoItem.GeoType = GeoType.Polyline Or _
               fi.GeoItem.GeoType = GeoType.Polygon
    End Function
    Private Function IsAShapeFile(fi As Tools.FileItem) As Boolean
        ' Used as the save dialog filter: accepts file geodatabase or shapefile items.
        Dim b As Boolean = (fi.GeoItem.FileType = GeoFileType.FileGDB) Or _
                           (fi.GeoItem.FileType = GeoFileType.Shapefile)
        Return b
    End Function
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        ' CONSENTE DI SELEZIONARE UN LAYER DA DISCO (FILE ACCESSO DIRETTO)'
        Try
            ' An output cannot be chosen until an input layer is named.
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(
                    My.Resources.ResWizardMessage.MSG_WZ_MISSING_INPUT_miss,
                    MsgBoxStyle.OkOnly, My.Resources.ResMain.Waiting)
                Return
            End If
            Dim tmp, pathSHPName As String
            Dim lRes, ok As Boolean
            Dim gfi As GeoFileItem
            Dim efd As New GeoCore.Tools.ValbeLix
            Dim pathName As String = AppGlobals.Settings.outputDialogPath
            efd.SetPath(pathName)
            efd.Filter = New Predicate(Of Tools.FileItem)(AddressOf IsAShapeFile)
            gfi = efd.Save()
            If Not gfi Is Nothing Then
                If gfi.FileType = GeoFileType.FileGDB Then
                    ' Inside a geodatabase, the output is the layer name appended as a child path;
                    ' for example, C:\data\x.gdb with layer roads gives C:\data\x.gdb\roads.
                    pathSHPName = gfi.FullFileName & "\" & gfi.LayerName
                    AppGlobals.Settings.outputDialogPath = gfi.FullFileName
                Else
                    pathSHPName = gfi.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(gfi.FullFileName)
                End If
                tmp = pathSHPName
                ' The layer file is checked only when the path passes the .shp check; a failing
                ' layer check shows a message and blanks the path.
                ok = PathValidator.IsValidPath(tmp, ".shp")
                If ok Then
                    lRes = LayerService.IsLayerFileValid(pathSHPName)
                    If Not lRes Then
                        Dim result As MsgBoxResult = MsgBox(My.Resources.ResWizardMessage.MSG_SDSW_LAYER_NOT_PRESENT & pathSHPName)
                        pathSHPName = String.Empty
                    End If
                End If
            Else
                pathSHPName = String.Empty
            End If
            ' A cancelled save also reaches here with an empty path, so the result box is always
            ' rewritten from BuildResultPath.
            Dim txt As String = LayerService.BuildResultPath(pathSHPName)
            txtResult.Text = txt
            setCmdFinish()
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message)
            ' After any error, the output box is cleared, which in turn disables Finish through
            ' TextChanged.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim t As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, My.Resources.ResCommandName.ORDER_FIELDS)

        Dim inp As String = cmbLay.Text
        Dim out As String = txtResult.Text

        Dim message As String = ""
        ' When the layer selection fails, the returned message is shown in the result dialog and
        ' the wizard closes without running the operation.
        If Not InputValidator.CheckLayerSelection(inp, message, "") Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = message
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose() ' Free the associated memory'
        Else


            Dim i As Integer
            Dim s As String = String.Empty
            ' Items are joined in list order with a trailing separator; for example, fields A and
            ' B give "A;B;".
            For i = 0 To lst2.Items.Count - 1
                s &= CStr(lst2.Items.Item(i).ToString) & ";"
            Next

            ' A return of 0 is treated as success; any other value is reported as an error.
            Dim res As Integer = t.OrderFields(inp, out, s)

            If res = 0 Then
                ResultStore.SaveResultPath(out)
                App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ResModalBox.OPERATION_COMPLETE_successfully
            Else
                ' A failed run clears the stored result path instead of keeping the previous one.
                ResultStore.ResultPath = String.Empty
                App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ResModalBox.ERROR_OCCURRED_DURING_OPERATION_occurred
            End If
            ' The result dialog opens at the wizard's top-left corner and shares the wizard's
            ' owner.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            Dim result As System.Windows.Forms.DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

            ' Close the current object window and free the associated memory
            Me.Close() : Me.Dispose()
        End If
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub
    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        loadFields()
        setCmdFinish()
    End Sub
    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        setCmdFinish()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and the first one that fails sets its message and disables
    ''' Finish; only when all pass is the message cleared and Finish enabled.
    ''' </summary>
    Private Sub setCmdFinish()

        Dim inputLayer As String = cmbLay.Text
        If Trim(inputLayer).Length = 0 Then
            labMessage.Text = My.Resources.ResWizardMessage.MSG_WZ_INPUT_EMPTY_miss
            cmdFinish.Enabled = False
            Return
        End If
        ' The input name must pass the same .shp path check used for the output.
        If Not PathValidator.IsValidPath(inputLayer, ".shp") Then
            labMessage.Text = My.Resources.ResWizardMessage.MSG_WZ_INPUT_INEXISTENT_miss
            cmdFinish.Enabled = False
            Return
        End If

        Dim newName As String = txtResult.Text
        If Trim(newName).Length = 0 Then
            labMessage.Text = My.Resources.ResWizardMessage.MSG_WZ_OUTPUT_EMPTY_miss
            cmdFinish.Enabled = False
            Return
        End If
        ' At least one field must be in the ordered list.
        If lst2.Items.Count = 0 Then
            labMessage.Text = My.Resources.ResWizardMessage.MSG_dissolveFieldsEmpty_WZ
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
#End Region
    ''' <summary>
    ''' Enables the remove, up and down buttons only while a list item is selected; with an empty
    ''' list, only the remove button is switched off.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If lst2.Items.Count > 0 Then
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
    End Sub
    Private Sub lst1_Del(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        ' Walking backwards keeps the indices of items not yet checked valid while items are
        ' removed.
        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) Then
                lst2.Items.RemoveAt(i)
            End If
        Next i
        setCmdFinish()
    End Sub
    Private Sub lst1_Up(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd3.Click
        Dim op As Integer = lst2.SelectedIndex
        ' Index 0 cannot move up, and -1 means nothing is selected, so both cases leave the list
        ' unchanged.
        If op > 0 Then
            ' Sposto l'elemento
            Dim v As String = lst2.SelectedItem.ToString
            Dim n As Integer = lst2.SelectedIndex
            ' Remove drops the first entry equal to the text, which is the selected one as long as
            ' names are not repeated.
            lst2.Items.Remove(v)
            lst2.Items.Insert(n - 1, v)
            ' Reselecting the moved item lets repeated clicks keep moving it.
            lst2.SelectedIndex = n - 1
        End If
    End Sub
    Private Sub lst1_Down(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd4.Click
        Dim op As Integer = lst2.SelectedIndex
        ' The last item has nowhere to go, so it stays in place; with no selection (-1) nothing moves.
        If op >= 0 And op < lst2.Items.Count - 1 Then
            Dim v As String = lst2.SelectedItem.ToString
            Dim n As Integer = lst2.SelectedIndex
            lst2.Items.Remove(v)
            lst2.Items.Insert(n + 1, v)
            lst2.SelectedIndex = n + 1
        End If
    End Sub
    Private Sub loadLayers()
        Dim Layers As New Collection
        Try
            Layers = LayerService.LoadLayers(featTypes)
            If Not Layers Is Nothing Then
                Dim nL As Integer = 0
                If Layers.Count > 0 Then nL = Layers.Count
                ' Collection is 1-based, so the loop runs from 1 to Count and is skipped when the
                ' collection is empty.
                For i As Integer = 1 To nL
                    cmbLay.Items.Add(Layers.Item(i))
                Next i
            End If
        Catch e As Exception
            MsgBox(e.Message)
        End Try
    End Sub
    Private Sub loadFields()
        Dim layName As String = cmbLay.Text
        If layName.Length = 0 Then Return
        ' When no list comes back, the field combo keeps its previous entries.
        Dim listOfFields As List(Of String) = FieldService.GetFieldNamesList(layName, StringTable.Lookup(8148), False)
        If listOfFields Is Nothing Then Return
        ' The combo is cleared before refilling so fields from the previous layer do not remain;
        ' the ordered list is not cleared.
        cmbDisFields.Items.Clear()
        For Each fld As String In listOfFields
            cmbDisFields.Items.Add(fld)
        Next
    End Sub
#Region "filterd Field"
    Private Sub cmbDisFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' Resetting the text below can raise this event again with no selection, and this guard
        ' ignores that case.
        If cmbDisFields.SelectedIndex = -1 Then
            Exit Sub
        End If
        ' A field already in the ordered list is not added a second time.
        If Not lst2.Items.Contains(cmbDisFields.Text) Then
            lst2.Items.Add(cmbDisFields.Text)
        End If
        ' Clearing the text readies the combo for the next pick.
        cmbDisFields.Text = ""
        setCmdFinish()
    End Sub
    Private Sub cmdAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        ' Replaces the ordered list with every field in the combo, in combo order.
        lst2.Items.Clear()
        Dim y As Integer
        For y = 0 To cmbDisFields.Items.Count - 1
            lst2.Items.Add(cmbDisFields.Items(y).ToString)
        Next y
        setCmdFinish()
    End Sub
#End Region
End Class
