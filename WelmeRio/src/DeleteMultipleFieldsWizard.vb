' Removes the selected attribute fields from a layer and writes the result to an output layer. The
' constructor points the embedded help browser at a local page, sets the four geometry types used
' to list layers, and fills the layer combo. Changing the input layer text reloads the field list.
' Every change to the input, the output or the field selection reruns CheckControlData, which
' enables Finish only when all three are present. Finish joins the selected field names and calls
' DeleteMultipleFields, then records or clears the result path and shows the shared result dialog
' at this form's position before closing.
Imports GeoCore.Tools
Imports GeoCore
Imports App

Public Class DeleteMultipleFieldsWizard
    ''' <summary>
    ''' This is evaluated when the form is created, so the workspace must already be set up; the
    ''' path names the local help page loaded into the browser.
    ''' </summary>
    Private helpFileName As String = App.AppContext.Workspace.Info.DirectoryPath + "\WFS\DeleteMultipleFieldsHelp.htm"
    Private listTypes As List(Of GeoType)

    Public Sub New()
        InitializeComponent()
        ' The file URL ends in a fragment, so the browser opens the page at the idinfo anchor.
        Dim fileName As String = "file:///" & helpFileName & "#idinfo"
        helpBrowser.Navigate(fileName)
        ' These are the same four types that ShapeAndTabFilter accepts, so listed layers and
        ' browsed layers share one set of geometry types.
        listTypes = New List(Of GeoType)()
        listTypes.Add(GeoType.Polygon)
        listTypes.Add(GeoType.Polyline)
        listTypes.Add(GeoType.Text)
        listTypes.Add(GeoType.Point)
        labMessage.Text = ""
        ' This runs last because LoadLayers reads listTypes, which must be filled first.
        LoadComboLayers()
    End Sub

    Private Sub LoadComboLayers()

        Dim coll As Collection = New Collection()
        Try
            coll = LayerService.LoadLayers(listTypes)

            If coll IsNot Nothing AndAlso coll.Count > 0 Then
                ' The Collection is 1-based, so the loop runs from 1 to Count; a Nothing or empty
                ' result adds nothing.
                For i As Integer = 1 To coll.Count
                    LayerCombo.Items.Add(coll(i))
                Next i
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click


        Try


            Dim dlg As New ValbeLix()
            Dim path = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(path)
            dlg.Filter = AddressOf ShapeAndTabFilter
            dlg.ShowDialog()
            Dim gf As GeoFileItem = dlg.GeoFileItem

            If gf Is Nothing Then Return
            Dim layName As String
            layName = gf.FullFeatureName

            ' The remembered path becomes the folder itself when a folder was picked, and the
            ' file's directory otherwise, so the next browse opens where this one ended.
            If gf.FileType = GeoFileType.Folder Then
                AppGlobals.Settings.inputDialogPath = gf.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(gf.FullFileName)
            End If
            ' The browsed layer is appended and selected; setting the selection updates the combo
            ' text, which reloads the field list through LayerCombo_TextChanged.
            LayerCombo.Items.Add(layName)
            Dim i As Integer = LayerCombo.Items.Count - 1
            LayerCombo.SelectedIndex = i
            CheckControlData()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function ShapeAndTabFilter(geoFileItem As GeoCore.Tools.FileItem) As Boolean
        Return geoFileItem.GeoItem.GeoType = GeoType.Polygon Or geoFileItem.GeoItem.GeoType = GeoType.Polyline Or geoFileItem.GeoItem.GeoType = GeoType.Point Or geoFileItem.GeoItem.GeoType = GeoType.Text
    End Function

    Private Function DirectoryAndTabFilter(geoFileItem As GeoCore.Tools.FileItem) As Boolean
        Return geoFileItem.GeoItem.FileType = GeoFileType.Folder Or geoFileItem.GeoItem.FileType = GeoFileType.MapInfo
    End Function


    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            If LayerCombo.Text = String.Empty Then
                Dim res As MsgBoxResult = MsgBox("enter a selected input layer", MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim dl As New ValbeLix()
            Dim defPath = AppGlobals.Settings.outputDialogPath
            dl.SetPath(defPath)
            dl.Filter = AddressOf DirectoryAndTabFilter
            ' When no target is chosen, Save returns Nothing, and that branch ends with an empty
            ' name being passed to BuildResultPath.
            Dim gf As GeoFileItem = dl.Save()
            Dim newLayerName As String

            If Not gf Is Nothing Then
                If gf.FileType = GeoFileType.Folder Then


                    newLayerName = gf.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = gf.FullFileName
                Else


                    newLayerName = gf.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(gf.FullFileName)
                End If

                ' The existence check runs only for a name that passes PathValidator; a name that
                ' fails validation is kept unchanged and still goes to BuildResultPath.
                Dim suc As Boolean = PathValidator.IsValidPath(newLayerName, StringTable.Lookup(1586))

                If suc Then

                    Dim ext As Boolean = LayerService.IsLayerFileValid(newLayerName)
                    If Not ext Then
                        MsgBox("Wrong path to output layer(Layer does not exist): " + newLayerName)
                        newLayerName = String.Empty
                    End If
                End If

            Else
                newLayerName = String.Empty
            End If
            ' Setting txtResult raises txtResult_TextChanged, which runs CheckControlData before
            ' the explicit call below.
            Dim res1 As String = LayerService.BuildResultPath(newLayerName)
            txtResult.Text = res1
            CheckControlData()
        Catch ex As Exception
            ' Any failure empties the output box, so CheckControlData then finds no output name
            ' and disables Finish.
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim generalDataManagement As New AlneRix.CYVOVOOutRun(True, "Data Management")
        Dim inLName As String = LayerCombo.Text
        Dim outLName As String = txtResult.Text

        Dim fieldList As String = String.Empty
        Dim i As Integer

        Dim listTmp As List(Of String) = New List(Of String)()
        ' Each selected name is prefixed with Chr(0), so fields A and B give Chr(0) & "A" & Chr(0)
        ' & "B", with a leading separator and none at the end.
        For i = 0 To lstFields.SelectedItems.Count - 1

            listTmp.Add(CStr(lstFields.SelectedItems(i)))
            fieldList = fieldList & Chr(0) & CStr(lstFields.SelectedItems(i))
        Next

        ' A return code of 0 counts as success; any other value clears the stored result path and
        ' shows the failure text.
        Dim resultCode As Integer = generalDataManagement.DeleteMultipleFields(inLName, outLName, fieldList)
        If resultCode = 0 Then
            ResultStore.SaveResultPath(outLName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        ' A manual start position lets Left and Top place the result dialog exactly over this
        ' form, and the dialog takes this form's owner.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        ' ShowDialog blocks, so this form is closed and disposed only after the result dialog is
        ' dismissed.
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub LayerCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerCombo.SelectedIndexChanged

    End Sub

    Private Sub LayerCombo_TextChanged(sender As Object, e As EventArgs) Handles LayerCombo.TextChanged
        ' Reloading clears the list, so any earlier field selection is lost and Finish stays
        ' disabled until fields are picked again.
        FillCoorSysCombo()
        CheckControlData()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckControlData()
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, leaving its message in labMessage and
    ''' Finish disabled. Only when all four pass (an input name, a valid input path, an output name
    ''' and at least one selected field) is the message cleared and Finish enabled.
    ''' </summary>
    Private Sub CheckControlData()

        Dim lName As String = LayerCombo.Text
        If Trim(lName).Length = 0 Then
            labMessage.Text = "bad version of input layer: "
            cmdFinish.Enabled = False
            Return
        End If
        If Not PathValidator.IsValidPath(lName, StringTable.Lookup(1586)) Then
            labMessage.Text = "wrong name of input layer: "
            cmdFinish.Enabled = False
            Return
        End If

        Dim newLayerName As String = txtResult.Text
        If Trim(newLayerName).Length = 0 Then
            labMessage.Text = "enter a valid output layer"
            cmdFinish.Enabled = False
            Return
        End If

        If lstFields.SelectedItems.Count < 1 Then
            labMessage.Text = "select one or more field names"
            cmdFinish.Enabled = False
            Return
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub FillCoorSysCombo()

        Dim lName As String = LayerCombo.Text
        ' An empty name returns before the list is cleared, so the previous field names stay
        ' shown.
        If lName.Length = 0 Then Return

        Dim sList As List(Of String) = FieldService.GetFieldNamesList(lName, StringTable.Lookup(8148), False)
        lstFields.Items.Clear()
        ' When no names come back, the field list is left empty.
        If sList Is Nothing Then Return
        For Each ss As String In sList
            lstFields.Items.Add(ss)
        Next
    End Sub

    Private Sub lstFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFields.SelectedIndexChanged
        CheckControlData()
    End Sub
End Class
