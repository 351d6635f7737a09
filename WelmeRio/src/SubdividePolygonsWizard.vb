''' <summary>
''' Gathers the settings for splitting the polygons of a layer into parts and hands them to
''' SubdividePolygons. The constructor opens a help page from the workspace folder and fills the
''' input list with polygon layers. The input and output buttons open file dialogs and store the
''' chosen folders in the app settings. Every change to the layer, output path, count mode, count or
''' count field runs SetControls, which enables Finish only when all checks pass. Choosing a layer
''' reloads its field names, and fields picked from cmbDisFields collect in lst2 as the attributes
''' to keep. Finish runs the job, records or clears the result path, and shows the shared result
''' dialog before closing.
''' </summary>
Public Class SubdividePolygonsWizard

    ''' <summary>
    ''' Workspace folder with a trailing backslash, so a file name can be appended to it directly.
    ''' </summary>
    Dim workingDirectoryManifold As String
    ' The result texts (named strings, not decoded: each gives its own name).
    Private Const rs0 As String = "rs0"
    Private Const dns As String = "dns"
    ''' <summary>
    ''' Geometry types passed to LoadLayers when the input list is filled; the constructor puts only
    ''' Polygon in it.
    ''' </summary>
    Dim geoTypes As List(Of GeoCore.GeoType)

    Sub New()
        'Set working directory
        workingDirectoryManifold = App.AppContext.Workspace.Info.DirectoryPath & "\"

        InitializeComponent()

        'Initialize help browser for current working directory
        Dim sFileName As String = "file://" & workingDirectoryManifold & "SubdividePolygonsDef.htm"
        helpBrowser.Navigate(sFileName)

        'Set geometry type
        geoTypes = New List(Of GeoCore.GeoType)
        ' geoTypes must be filled before InitInTestLays, which passes it to LoadLayers.
        geoTypes.Add(GeoCore.GeoType.Polygon)

        'add the datasets of proper geometry type into input layer collection
        labMessage.Text = ""

        ' Runs last so the combo box exists and labMessage is already blank.
        InitInTestLays()
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        'Select input layer
        Try
            Dim layerName As String

            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim initialDirectory = App.AppGlobals.Settings.inputDialogPath
            dialog.SetPath(initialDirectory)
            ' The dialog lists only items that Filter accepts, which means polygon layers.
            dialog.Filter = AddressOf Me.Filter
            dialog.ShowDialog()

            Dim geoFileItem As GeoCore.GeoFileItem = dialog.GeoFileItem

            If geoFileItem Is Nothing Then
                Exit Sub
            End If

            layerName = geoFileItem.FullFeatureName

            ' For a File GDB the next open dialog starts inside the .gdb itself; for other types
            ' it starts in the folder that holds the file.
            If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            ' Selecting the new entry changes cmbLay's text, which raises cmbLay_TextChanged and
            ' reloads the field lists. SetControls then runs again to refresh the Finish button.
            Dim i = cmbLay.Items.Add(layerName)
            Dim j = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = j
            SetControls()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function Filter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return item.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    Private Function SaveFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Only File GDB and shapefile targets can be chosen when saving.
        Return item.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function


    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Dim layerName As String

        Dim firstBox As Boolean, isOK As Boolean
        Dim fileName As String
        Dim geoFileItem As GeoCore.GeoFileItem

        Try
            If cmbLay.Text = String.Empty Then
                MsgBox("The input dataset name cannot be an empty.", , "Warning")
                Exit Sub
            End If

            Dim dialog As New GeoCore.Tools.ValbeLix
            Dim initialDirectory = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(initialDirectory)
            dialog.Filter = AddressOf SaveFilter
            ' Save returns Nothing when the user cancels, and the output name is then cleared
            ' below.
            geoFileItem = dialog.Save

            If Not geoFileItem Is Nothing Then
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' The layer sits inside the file. For example, FullFileName "C:\d\p.gdb" and
                    ' LayerName "roads" give "C:\d\p.gdb\roads".
                    layerName = geoFileItem.FullFileName & App.AppGlobals.LayerSign & geoFileItem.LayerName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    layerName = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                Dim pathMessage As String = String.Empty
                ' A name that fails the path check keeps its value and goes on to BuildResultPath.
                ' Only a name that passes the check and then fails IsLayerFileValid is cleared
                ' here.
                firstBox = App.PathValidator.IsValidPath(layerName, pathMessage)
                If firstBox Then
                    isOK = App.LayerService.IsLayerFileValid(layerName)
                    If Not isOK Then
                        MsgBox("Saving data to the " + layerName)
                        layerName = String.Empty
                    End If
                End If
            Else
                layerName = String.Empty
            End If

            ' BuildResultPath is also called with an empty name, after a cancel or a failed layer
            ' check. Setting txtResult raises txtResult_TextChanged, which runs SetControls.
            fileName = App.LayerService.BuildResultPath(layerName)
            txtResult.Text = fileName

            SetControls()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        Dim dobj As New AlneRix.CYVOVOOutRun(True, "ExportLayerText")

        Dim normLayerName As String = cmbLay.Text
        Dim newLayerName As String = txtResult.Text
        Dim errorMessage As String = ""

        ' If the input layer fails this check, the error text goes to the shared result dialog,
        ' and the wizard closes without running the job.
        If Not App.InputValidator.CheckLayerSelection(normLayerName, errorMessage) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errorMessage
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        Dim numSubdivFieldName As String
        Dim numSubdivisions As Integer

        ' In field mode the count for each polygon comes from the chosen field, and a count of 0
        ' is passed. Otherwise a fixed count is passed with an empty field name, so only one of
        ' the two carries a value.
        If chkNumField.Checked = True Then
            numSubdivFieldName = cmbNumSubdivisionsField.Text
            numSubdivisions = 0
        Else
            ' Convert.ToInt32 rounds a double to the nearest integer, and halves go to the even
            ' one: "3.7" gives 4 and "2.5" gives 2.
            numSubdivisions = Convert.ToInt32(Convert.ToDouble(Trim(txtNumSubdivisions.Text)))
            numSubdivFieldName = String.Empty
        End If

        '================ create a list for attributes to preserve ==========================
        Dim i As Integer
        Dim attrPreserveNames As New List(Of String)
        Dim attrPreserve As String = String.Empty
        ' Builds a comma-separated list with a trailing comma: lst2 items "NAME" and "AREA" give
        ' "NAME,AREA,". An empty lst2 gives an empty string.
        For i = 0 To lst2.Items.Count - 1
            attrPreserveNames.Add(lst2.Items(i).ToString)
            attrPreserve = attrPreserve & lst2.Items(i).ToString & ","
        Next i

        Dim errCode As Integer
        errCode = dobj.SubdividePolygons(normLayerName, newLayerName, numSubdivisions, numSubdivFieldName, attrPreserve)

        ' An error code of 0 means success: the output path is saved and rs0 is shown. Any other
        ' code clears ResultPath and shows dns.
        If errCode = 0 Then
            App.ResultStore.SaveResultPath(newLayerName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = rs0
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = dns
        End If

        ' The modal dialog opens at the wizard's top-left corner under the wizard's owner. The
        ' wizard is then closed and disposed, so each run needs a new instance.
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

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        ' Fields are reloaded before validation so the count-field combo matches the new layer.
        FillDataFields()
        SetControls()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        SetControls()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: input name, input path, output name, then the subdivision count
    ''' or count field. The first failure shows its message, disables Finish and stops, so only one
    ''' message appears at a time.
    ''' </summary>
    Private Sub SetControls()
        Dim layerName As String = cmbLay.Text

        If Trim(layerName).Length = 0 Then
            labMessage.Text = "Please initialize input layer name"
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim pathMessage As String = String.Empty
        If Not App.PathValidator.IsValidPath(layerName, pathMessage) Then
            labMessage.Text = "Input dataset doesn't exist. "
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim resultLayer As String = txtResult.Text

        If Trim(resultLayer).Length = 0 Then
            labMessage.Text = "Please initialize output dataset name"
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If chkNumField.Checked Then
            If Trim(cmbNumSubdivisionsField.Text).Length = 0 Then
                labMessage.Text = "The number of subdivisions fields is empty"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            ' In fixed-count mode the text must be numeric and greater than zero. For example,
            ' "abc" and "-2" are rejected with the same message.
            If IsNumeric(Trim(txtNumSubdivisions.Text)) Then
                Dim num = Convert.ToDouble(Trim(txtNumSubdivisions.Text))
                If num <= 0 Then
                    labMessage.Text = "The number of subdivisions must be positive"
                    cmdFinish.Enabled = False
                    Exit Sub
                End If
            Else
                labMessage.Text = "The number of subdivisions must be positive"
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If

        ' Every check passed, so the message is cleared and Finish can be used.
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbNumSubdivisionsField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumSubdivisionsField.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' This handler is attached to both TextChanged and SelectedIndexChanged, so typing a field
    ''' name and picking one from the list both trigger validation.
    ''' </summary>
    Private Sub cmbNumSubdivisionsField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNumSubdivisionsField.TextChanged, cmbNumSubdivisionsField.SelectedIndexChanged
        SetControls()
    End Sub

    Private Sub txtCellSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetControls()
    End Sub

    Private Sub InitInTestLays()
        Dim InTestLay As New Collection
        Dim length As Integer
        Dim k As Integer

        ' Load errors are shown in a message box, leaving the list with whatever was added before
        ' the failure.
        Try
            InTestLay = App.LayerService.LoadLayers(geoTypes)

            If InTestLay IsNot Nothing Then
                length = InTestLay.Count
                If length > 0 Then
                    ' Collection indexes start at 1, so the loop runs from 1 to Count.
                    For k = 1 To length
                        cmbLay.Items.Add(InTestLay.Item(k))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub FillDataFields()
        Dim errorMessage As String, geoLayerName As String
        Dim dataFields As List(Of String)
        Dim dataField As String
        Dim str = cmbLay.Text
        ' An empty layer name exits before the field lists are cleared, so they keep the fields of
        ' the previous layer.
        If str.Length = 0 Then
            Exit Sub
        Else
            cmbDisFields.Items.Clear()
            cmbNumSubdivisionsField.Items.Clear()
            ' Clearing the text also blanks a count field chosen for the previous layer, and
            ' SetControls then reports it as empty in field mode.
            cmbNumSubdivisionsField.Text = ""

            geoLayerName = str
            dataFields = App.FieldService.GetFieldNamesList(geoLayerName, "", False)

            If dataFields Is Nothing Then
                Exit Sub
            Else
                ' Both combo boxes get the same field names in the same order.
                For Each dataField In dataFields
                    Me.cmbNumSubdivisionsField.Items.Add(dataField)
                    Dim i1 = cmbDisFields.Items.Add(dataField)
                Next dataField
            End If
        End If
    End Sub

    Private Sub chkNumField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNumField.CheckedChanged
        ' Only one input is visible at a time, matching the mode that cmdFinish_Click reads.
        If chkNumField.Checked = True Then
            txtNumSubdivisions.Visible = False
            cmbNumSubdivisionsField.Visible = True
        Else
            txtNumSubdivisions.Visible = True
            cmbNumSubdivisionsField.Visible = False
        End If
        SetControls()
    End Sub

    Private Sub txtNumSubdivisions_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumSubdivisions.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim c As Char = e.KeyChar
        ' Setting Handled to True drops the key, so FilterKeyChar's result decides which
        ' characters reach the box.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, c, False)
    End Sub


    Private Sub txtNumSubdivisions_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumSubdivisions.TextChanged
        SetControls()
    End Sub

    Private Sub cmbDisFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDisFields.SelectedIndexChanged
        ' This guard skips the event raised when nothing is selected, such as after the text is
        ' cleared below, so no empty entry is added. Fields are not checked for duplicates, so one
        ' field can be added more than once.
        If cmbDisFields.SelectedIndex < 0 Then Exit Sub
        lst2.Items.Add(cmbDisFields.Text)
        cmbDisFields.Text = ""
    End Sub


    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        ' Items are removed from the end backwards, so each removal leaves the indexes of the
        ' items still to be checked unchanged.
        For i = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) = True Then
                lst2.Items.RemoveAt(i)
            End If
        Next i

        SetControls()

    End Sub

    Private Sub cmbNumSubdivisionsField_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
