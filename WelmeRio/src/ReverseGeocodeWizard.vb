' Collects a point input layer, a polyline reference layer, an output path, a tolerance and field
' choices, then passes them to CYVOVOOutRun.ReverseGeocoding. Layers come from the combo boxes,
' which are filled at construction with loaded layers of the matching geometry, or from the file
' dialogs, which also store the last folder in the shared settings. Each edit to a layer, the
' output or the tolerance re-runs ChangeTextSub, the only place that enables Finish. The option
' buttons decide how many field-role lists are shown. The reference layer's fields fill both the
' role lists and the copy-field list, and the copy-field list leaves out any field already picked
' for a role.
Imports App
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports AlneRix


Public Class ReverseGeocodeWizard

    ''' <summary>
    ''' Help page path under the workspace directory; the constructor opens it at the
    ''' ReverseGeocodeWizard anchor.
    ''' </summary>
    Private strPath As String = App.AppContext.Workspace.Info.DirectoryPath & "\Help\VelriVan.html"
    ''' <summary>
    ''' Geometry types passed to LoadLayers to list candidate input layers; only points are
    ''' accepted.
    ''' </summary>
    Private ptInLayerList As List(Of GeoType)
    ''' <summary>
    ''' Geometry types for candidate reference layers; only polylines are accepted, matching
    ''' FilterRefLayers.
    ''' </summary>
    Private ptRefLayerList As List(Of GeoType)
    ' The copy-field list's separator, one the entry's field list parser splits on.
    Private Const f_delimeter As String = vbNullChar

    Public Sub New()
        Dim strURISting As String
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strURISting = "file:///" + strPath + "#ReverseGeocodeWizard"
        helpBrowser.Navigate(strURISting)
        'populate point layers 
        ptInLayerList = New List(Of GeoType)
        ' The type lists must be built before PopolaLayer and PopolaRefLayer run below, because
        ' those methods read them.
        ptInLayerList.Add(GeoType.Point)
        'populate point reference layers
        ptRefLayerList = New List(Of GeoType)
        ptRefLayerList.Add(GeoType.Polyline)
        labMessage.Text = ""
        ' populate comboboxes with layers loaded
        PopolaLayer()
        PopolaRefLayer()
    End Sub

    Private Sub PopolaLayer()
        Dim strList As New Collection
        Dim i As Integer

        ' Errors are shown in a message box, and the combo may stay empty or partly filled.
        Try
            ' LoadLayers returns a 1-based VB Collection, so the loop runs from 1 to Count instead
            ' of from 0.
            strList = LayerService.LoadLayers(ptInLayerList)
            If Not strList Is Nothing Then
                If strList.Count > 0 Then
                    For i = 1 To strList.Count
                        cmbLay.Items.Add(strList.Item(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub PopolaRefLayer()
        Dim strList As New Collection
        Dim i As Integer

        Try
            ' Same steps as PopolaLayer, but uses the polyline type list and fills the reference
            ' combo.
            strList = LayerService.LoadLayers(ptRefLayerList)
            If Not strList Is Nothing Then

                If strList.Count > 0 Then
                    Dim index As Integer
                    For i = 1 To strList.Count
                        index = cmbRefLay.Items.Add(strList.Item(i))
                    Next

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        'Here let's open a dialog file to select the input layer to insert in the comboBox
        Try
            Dim strOutName As String
            Dim torvaRiaItem As GeoFileItem
            Dim fd As New ValbeLix
            ' This local shadows the class-level help path and holds the last folder used for
            ' input dialogs.
            Dim strPath As String = AppGlobals.Settings.inputDialogPath
            fd.SetPath(strPath)
            fd.Filter = AddressOf FilterInputLayers
            fd.ShowDialog()
            'verifying user choose
            torvaRiaItem = fd.GeoFileItem
            If torvaRiaItem Is Nothing Then Exit Sub
            strOutName = torvaRiaItem.FullFeatureName
            ' For a shapefile the remembered path is the file itself; for other formats only its
            ' directory is kept, so the next dialog opens there.
            If torvaRiaItem.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = torvaRiaItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(torvaRiaItem.FullFileName)
            End If
            Dim index As Integer
            ' The chosen layer is appended, and then the last item in the list is selected.
            ' Changing the selection also changes the text, which raises cmbLay_TextChanged.
            index = cmbLay.Items.Add(strOutName)
            index = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = index
            ChangeTextSub()
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try


    End Sub

    Private Function FilterInputLayers(ByVal etItem As FileItem) As Boolean
        'limit file selection in dialog box to point layers
        Return etItem.GeoItem.GeoType = GeoType.Point
    End Function

    ''' <summary>
    ''' Output may be a shapefile or a GeoPackage. Only shapefile paths get the existing-file check
    ''' in cmdResult_Click.
    ''' </summary>
    Private Function FilterOutputLayers(ByVal etItem As FileItem) As Boolean
        'limit file selection in dialog box to shapefiles, sqlite
        Return etItem.GeoItem.FileType = GeoFileType.Shapefile Or etItem.GeoItem.FileType = GeoFileType.GeoPackage
    End Function

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            'here let's call the save dialog window to select an output shapefile
            If cmbLay.Text = String.Empty Then
                Dim result As MsgBoxResult = MsgBox(My.Resources.ErrMsg35, , My.Resources.ErrMsg36)
                Exit Sub
            End If
            Dim fd As New ValbeLix
            Dim bRep As Boolean
            Dim strOutName As String
            Dim strPath As String = AppGlobals.Settings.outputDialogPath
            fd.SetPath(strPath)
            fd.Filter = AddressOf FilterOutputLayers
            Dim torvaRiaItem As GeoFileItem = fd.Save()
            If torvaRiaItem IsNot Nothing Then
                ' A shapefile is named by its feature name; for a GeoPackage the container file
                ' path is used. Either way the dialog folder is remembered, as in
                ' cmdInputLayer_Click.
                If torvaRiaItem.FileType = GeoFileType.Shapefile Then
                    strOutName = torvaRiaItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = torvaRiaItem.FullFileName
                Else
                    strOutName = torvaRiaItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(torvaRiaItem.FullFileName)
                End If
                ' For a .shp path, IsLayerFileValid decides whether the target can be replaced. If
                ' it returns False, the user is told and the name is blanked.
                bRep = PathValidator.IsValidPath(strOutName, ".shp")
                If bRep = True Then
                    Dim bCanDelete As Boolean
                    bCanDelete = LayerService.IsLayerFileValid(strOutName)
                    If bCanDelete = False Then
                        Dim result As MsgBoxResult = MsgBox(My.Resources.ErrMsg18 & strOutName)
                        strOutName = String.Empty
                    End If
                End If
            Else
                strOutName = String.Empty
            End If

            ' Runs even when strOutName was blanked by a cancel or a refused file. Setting
            ' txtResult raises txtResult_TextChanged, and ChangeTextSub is also called directly
            ' after it.
            Dim strFullPath As String = LayerService.BuildResultPath(strOutName)

            txtResult.Text = strFullPath

            ChangeTextSub()
        Catch exc As Exception
            Dim result As MsgBoxResult = MsgBox(exc.Message)
            txtResult.Text = String.Empty

        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        'here let's run the reversegeocode command from AlneRix dll


        Dim outX As New CYVOVOOutRun(True)
        Dim strLayIn As String
        Dim strLayRef As String
        Dim strLayOut As String
        Dim strMsg As String = ""
        Dim dTolerance As Double
        Dim strTypes As String
        Dim bKeepSourceSref As Boolean

        strLayIn = cmbLay.Text
        strLayRef = cmbRefLay.Text
        strLayOut = txtResult.Text

        Dim bCanProceed As Boolean
        ' CheckLayerSelection fills strMsg when it refuses. In that case the result dialog shows
        ' the message at the wizard's top-left, and the wizard closes without running.
        bCanProceed = InputValidator.CheckLayerSelection(strLayIn, strMsg, strLayRef)
        If bCanProceed = False Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = strMsg
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            MyBase.Dispose()
            Exit Sub
        End If

        ' Finish is only enabled after ChangeTextSub has checked that the tolerance is numeric and
        ' greater than 0.
        dTolerance = Convert.ToDouble(txtTolerance.Text)

        Dim options As Dictionary(Of String, String)
        options = New Dictionary(Of String, String)
        Dim strField1 As String = Trim(lstFields1.Text)
        Dim strField2 As String = Trim(lstFields2.Text)
        Dim strField3 As String = Trim(lstFields3.Text)
        Dim strField4 As String = Trim(lstFields4.Text)

        ' The radio buttons map to the option constants out of order: opTyp1 gives RGOption3,
        ' opTyp2 gives RGOption1, and any other choice gives RGOption2.
        If opTyp1.Checked = True Then
            strTypes = AppGlobals.RGOption3
        ElseIf opTyp2.Checked = True Then
            strTypes = AppGlobals.RGOption1
        Else
            strTypes = AppGlobals.RGOption2
        End If

        bKeepSourceSref = chkKeepSourceSref.Checked

        Dim strCoppyFields As String = String.Empty
        Dim i As Integer = 0
        Dim selectedFields As New List(Of String)
        ' Each selected copy field is prefixed with the separator, so selecting A then B gives
        ' separator, A, separator, B, with a leading separator.
        For i = 0 To lstFields.SelectedItems.Count - 1
            selectedFields.Add(lstFields.SelectedItems(i))
            strCoppyFields = strCoppyFields & f_delimeter & lstFields.SelectedItems(i)
        Next
        ' A return of 0 counts as success. Any other value clears the stored result path and shows
        ' the error text.
        Dim res As Integer = outX.ReverseGeocoding(strLayIn, strLayRef, strLayOut, dTolerance, strTypes, strField1, strField2, strField3, strField4, strCoppyFields, bKeepSourceSref)
        If res = 0 Then
            ResultStore.SaveResultPath(strLayOut)

            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.InfoMsg11
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ErrMsg21
        End If
        ' The dialog opens modally at the wizard's top-left corner and owned by the wizard's
        ' owner. The wizard closes once it is dismissed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        MyBase.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        'Check the input layer
        ChangeTextSub()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        'check the output shapefile name
        ChangeTextSub()

    End Sub

    ''' <summary>
    ''' Checks run in this fixed order: input layer, output, reference layer, tolerance. The first
    ''' failure sets its own message and disables Finish, so the label always shows the earliest
    ''' missing or bad item. For example, valid layers and output with a tolerance of "0" or "abc"
    ''' stop at ErrMsg31.
    ''' </summary>
    Private Sub ChangeTextSub()
        Dim strLayIn As String
        strLayIn = cmbLay.Text
        Dim strLayOut As String
        If Trim(strLayIn).Length = 0 Then
            labMessage.Text = My.Resources.InfoMsg12
            cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim bExist As Boolean
        bExist = PathValidator.IsValidPath(strLayIn, ".shp")
        If bExist = False Then
            labMessage.Text = My.Resources.ErrMsg33
            cmdFinish.Enabled = False
            Exit Sub
        End If

        strLayOut = txtResult.Text
        If Trim(strLayOut).Length = 0 Then
            labMessage.Text = My.Resources.InfoMsg17
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'Check the reference layer 
        Dim strRefLay As String = cmbRefLay.Text

        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = My.Resources.InfoMsg32
            cmdFinish.Enabled = False
            Exit Sub
        End If
        bExist = PathValidator.IsValidPath(strRefLay, ".shp")
        If bExist = False Then
            labMessage.Text = My.Resources.ErrMsg34
            cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The units label follows whichever layer's spatial reference will be kept: the input
        ' layer when the checkbox is ticked, otherwise the reference layer.
        If chkKeepSourceSref.Checked = True Then
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(strLayIn)
        Else
            lblUnits.Text = LayerService.GetLayerSrefLinearUnits(strRefLay)
        End If
        If IsNumeric(Trim(txtTolerance.Text)) = True Then
            Dim dTolerance As Double
            dTolerance = Convert.ToDouble(Trim(txtTolerance.Text))
            If dTolerance <= 0 Then
                labMessage.Text = My.Resources.ErrMsg31
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = My.Resources.ErrMsg31
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Reached only when every check above passes. This is the only place Finish is enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub


    ''' <summary>
    ''' Clears and refills all five field lists from the reference layer, so any earlier role picks
    ''' and copy-field selections are lost.
    ''' </summary>
    Private Sub PopulateFields()
        lstFields1.Items.Clear()
        lstFields2.Items.Clear()
        lstFields3.Items.Clear()
        lstFields4.Items.Clear()
        lstFields.Items.Clear()
        Dim strLayer As String
        strLayer = cmbRefLay.Text

        If strLayer.Length = 0 Then Exit Sub
        Dim coll As List(Of String)
        ' The separator is passed doubled, the same way ChangeRefList passes it.
        coll = FieldService.GetFieldNamesList(strLayer, f_delimeter & f_delimeter, False)
        If coll Is Nothing Then Exit Sub
        Dim colString As List(Of String)
        colString = FieldService.GetFieldNamesList(strLayer, f_delimeter & f_delimeter, False)
        If colString Is Nothing Then
        Else
            ' The copy list gets every field here. ChangeRefList later removes those chosen in the
            ' role lists.
            For Each fld As String In coll
                Dim index As Integer
                index = lstFields.Items.Add(fld)
            Next
            ' All four role lists get the same field names, including the ones that are hidden for
            ' the chosen option.
            For Each fldS As String In colString
                Dim index As Integer
                index = lstFields1.Items.Add(fldS)
                index = lstFields2.Items.Add(fldS)
                index = lstFields3.Items.Add(fldS)
                index = lstFields4.Items.Add(fldS)
            Next
        End If

    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged

    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click

        Try
            Dim strOutName As String
            Dim iResult As DialogResult
            Dim torvaRiaItem As GeoFileItem
            Dim fd As New ValbeLix
            ' Shares inputDialogPath with the input-layer dialog, so both dialogs open in the
            ' folder last used by either one.
            Dim strPath As String = AppGlobals.Settings.inputDialogPath
            fd.SetPath(strPath)
            fd.Filter = AddressOf FilterRefLayers
            iResult = fd.ShowDialog()
            'verifying user choose
            torvaRiaItem = fd.GeoFileItem
            If torvaRiaItem Is Nothing Then Exit Sub
            strOutName = torvaRiaItem.FullFeatureName
            If torvaRiaItem.FileType = GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = torvaRiaItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(torvaRiaItem.FullFileName)
            End If
            Dim index As Integer
            ' Same append-and-select-last steps as the input button. Here the text change raises
            ' cmbRefLay_TextChanged, which also reloads the field lists.
            index = cmbRefLay.Items.Add(strOutName)
            index = cmbRefLay.Items.Count - 1
            cmbRefLay.SelectedIndex = index
            ChangeTextSub()
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try


    End Sub

    Private Function FilterRefLayers(ByVal etItem As FileItem) As Boolean
        Return etItem.GeoItem.GeoType = GeoType.Polyline
    End Function


    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        ' Validation runs first, then the field lists are rebuilt for the new reference layer.
        ChangeTextSub()
        PopulateFields()
    End Sub
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        'numeric text boxes
        Dim tb As TextBox = sender
        Dim charPressed As Char = e.KeyChar
        ' Setting Handled to True stops the key from reaching the box, so whatever FilterKeyChar
        ' rejects is never typed.
        e.Handled = NativeMethods.FilterKeyChar(tb, charPressed, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ChangeTextSub()
    End Sub

    Private Sub opTyp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opTyp1.Click, opTyp2.Click, opTyp3.Click
        ' opTyp1 hides all four role lists, opTyp2 shows two, and opTyp3 shows four with their own
        ' labels. Each branch empties the role lists before PopulateFields refills them.
        If sender Is opTyp1 Then
            lbl1.Visible = False
            lbl2.Visible = False
            lbl3.Visible = False
            lbl4.Visible = False
            lstFields1.Visible = False
            lstFields2.Visible = False
            lstFields3.Visible = False
            lstFields4.Visible = False
            lstFields1.Items.Clear()
            lstFields2.Items.Clear()
            lstFields3.Items.Clear()
            lstFields4.Items.Clear()
        ElseIf sender Is opTyp2 Then
            lbl1.Text = My.Resources.ReverseOption1
            lbl2.Text = My.Resources.ReverseOption2
            lbl1.Visible = True
            lbl2.Visible = True
            lbl3.Visible = False
            lbl4.Visible = False
            lstFields1.Visible = True
            lstFields2.Visible = True
            lstFields3.Visible = False
            lstFields4.Visible = False
            lstFields1.Items.Clear()
            lstFields2.Items.Clear()
            lstFields3.Items.Clear()
            lstFields4.Items.Clear()
        ElseIf sender Is opTyp3 Then
            lbl1.Text = My.Resources.ReverseOption3
            lbl2.Text = My.Resources.ReverseOption4
            lbl3.Text = My.Resources.ReverseOption5
            lbl4.Text = My.Resources.ReverseOption6
            lbl1.Visible = True
            lbl2.Visible = True
            lbl3.Visible = True
            lbl4.Visible = True
            lstFields1.Visible = True
            lstFields2.Visible = True
            lstFields3.Visible = True
            lstFields4.Visible = True
            lstFields1.Items.Clear()
            lstFields2.Items.Clear()
            lstFields3.Items.Clear()
            lstFields4.Items.Clear()
        End If
        'popolate coordinates layer
        PopulateFields()
        ChangeTextSub()

    End Sub

    Private Sub lstFieldsTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields4.SelectedIndexChanged, lstFields3.SelectedIndexChanged, lstFields2.SelectedIndexChanged, lstFields1.SelectedIndexChanged
        'list of avilable fields from reference layer
        ChangeRefList()
        ChangeTextSub()
    End Sub

    ''' <summary>
    ''' Rebuilds the copy-field list so that no field appears both in a role and among the copied
    ''' fields. For example, with fields Name, Code and Type and Code picked in lstFields1, the list
    ''' becomes Name and Type.
    ''' </summary>
    Private Sub ChangeRefList()

        Dim coll As List(Of String)
        Dim strLayer As String
        strLayer = cmbRefLay.Text
        'initialize form I suppose...
        If strLayer.Length = 0 Then
            PopulateFields()
            Exit Sub
        End If
        If PathValidator.IsValidPath(strLayer, ".shp") = False Then
            PopulateFields()
            Exit Sub
        End If
        coll = FieldService.GetFieldNamesList(strLayer, f_delimeter & f_delimeter, False)
        If coll Is Nothing Then Exit Sub
        ' The copy list is cleared before refilling, so fields selected in it earlier are
        ' deselected.
        lstFields.Items.Clear()
        For Each fld As String In coll
            If lstFields1.Text <> fld And lstFields2.Text <> fld And lstFields3.Text <> fld And lstFields4.Text <> fld Then
                Dim index As Integer
                index = lstFields.Items.Add(fld)
            End If
        Next
    End Sub

    Private Sub chkKeepSourceSref_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepSourceSref.CheckedChanged
        Try
            ' Units are only recalculated when both layers are set and both have valid .shp paths.
            ' Any error here is ignored, and the label keeps its last value.
            If Trim(cmbLay.Text).Length = 0 Or Trim(cmbRefLay.Text).Length = 0 Then Exit Sub
            Dim strLayer As String
            Dim strLayer2 As String
            strLayer = cmbLay.Text
            strLayer2 = cmbRefLay.Text
            If PathValidator.IsValidPath(strLayer, ".shp") = False Then
                Exit Sub
            End If
            If PathValidator.IsValidPath(strLayer2, ".shp") = False Then
                Exit Sub
            End If
            ' Follows the same choice as ChangeTextSub: input layer units when checked, reference
            ' layer units otherwise.
            If chkKeepSourceSref.Checked = True Then
                lblUnits.Text = LayerService.GetLayerSrefLinearUnits(strLayer)
            Else
                lblUnits.Text = LayerService.GetLayerSrefLinearUnits(strLayer2)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
