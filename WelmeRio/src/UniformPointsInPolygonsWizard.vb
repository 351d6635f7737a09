' Collects the settings for scattering points inside polygons and passes them to
' AlneRix.CYVOVOOutRun.UniformPointsInPolygons. The user picks a polygon input layer and an output
' target through ValbeLix dialogs, then chooses a fixed point count or a count field, an angle
' source and a minimum distance. Changes to these inputs go through readyForProcess, the only
' place that enables Finish, and it shows the first unmet requirement. cmdFinish_Click reads only
' the controls that chkNumField and cmbAngleFrom made visible and runs the engine. It then records
' the output path on success and shows the shared ResultDialog before closing the wizard.
Imports System.IO
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class UniformPointsInPolygonsWizard
    ' The wizard's texts. The angle sources are the words the engine tells apart: "random" turns each
    ' polygon's points by a random angle; a value, a field or zero set it.
    Private Const strHelpNavPrefix As String = "file://"
    Private Const strHelpFolderFromBasicTools As String = "/Help/BasicTools/"
    Private Const strHTMLExt As String = ""
    Private Const strFieldValue As String = "value"
    Private Const strAngleField As String = "field"
    Private Const strAngleZero As String = "zero"
    Private Const strAngleRandom As String = "random"
    Private Const strProcessingName As String = "Points uniform in polygon"
    Private Const msgWizard As String = "Points uniform in polygon"
    Private Const msgSelectInputLayer As String = "Select Input layer"
    Private Const msgCheckLayerString As String = "Check layer string"
    Private Const msgSelectOutputLayer As String = "Select output layer"
    Private Const msgCannotOverwrite As String = "Cannot overwrite the layer: "
    Private Const strCOMPLETED As String = "Points created."
    Private Const strERROR As String = "Points were not created."
    ''' <summary>
    ''' Built from the workspace directory when the form instance is created, before the constructor
    ''' body runs, so the help page path is ready for the Navigate call.
    ''' </summary>
    Dim helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & strHelpFolderFromBasicTools & "UniformPointsInPolygons.html"
    ''' <summary>
    ''' Geometry types handed to LoadLayers when the input list is filled. Only Polygon is added, so
    ''' only polygon layers are offered.
    ''' </summary>
    Dim prjList As List(Of GeoType)

    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Добавить любую инициализацию после вызова InitializeComponent().
        Dim strHelp As String = strHelpNavPrefix & helpFile & strHTMLExt
        helpBrowser.Navigate(strHelp)
        ' prjList must be filled before FillInputFields runs below, because that call reads it to
        ' choose which loaded layers to list.
        prjList = New List(Of GeoType)
        prjList.Add(GeoType.Polygon)
        labMessage.Text = ""

        ' Angle
        Dim idx As Integer
        ' The items are added in the order value, field, zero, random, and "value" is the starting
        ' choice. The returned indexes are not used afterwards.
        cmbAngleFrom.Items.Add(strFieldValue)
        idx = cmbAngleFrom.Items.Add(strAngleField)
        cmbAngleFrom.Items.Add(strAngleZero)
        idx = cmbAngleFrom.Items.Add(strAngleRandom)
        cmbAngleFrom.Text = strFieldValue
        Call FillInputFields()
    End Sub

    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim myDlg As New ValbeLix
            Dim strLastInputPath As String = AppGlobals.Settings.inputDialogPath
            myDlg.SetPath(strLastInputPath)
            myDlg.Filter = AddressOf LayerFilter
            ' The dialog result is not checked. A null GeoFileItem is what stops the method when
            ' nothing was chosen.
            Dim ans As DialogResult = myDlg.ShowDialog
            Dim fileObj As GeoCore.GeoFileItem = myDlg.GeoFileItem
            If fileObj Is Nothing Then
                Return
            End If
            Dim strLayerName As String = fileObj.FullFeatureName()
            ' Save file path to settings
            If fileObj.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fileObj.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(fileObj.FullFileName)
            End If
            ' Adding and selecting the new entry changes cmbLay's text, which fires
            ' cmbLay_TextChanged and reloads the field lists. The same name picked twice is added
            ' twice.
            cmbLay.Items.Add(strLayerName)
            Dim idxCount As Integer = cmbLay.Items.Count() - 1
            cmbLay.SelectedIndex = idxCount
            Call readyForProcess()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function LayerFilter(GeoFileItem As GeoCore.Tools.FileItem) As Boolean
        Return GeoFileItem.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function
    Private Function LayerOut(GeoFileItem As GeoCore.Tools.FileItem) As Boolean
        ' Output filter for the save dialog: only file geodatabase and shapefile targets pass.
        Return GeoFileItem.GeoItem.FileType = GeoFileType.FileGDB Or GeoFileItem.GeoItem.FileType = GeoFileType.Shapefile
    End Function
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An input layer must be chosen before an output, so the output step cannot run ahead
            ' of the input.
            If cmbLay.Text = String.Empty Then
                Dim vbResult = MsgBox(msgSelectInputLayer, , msgWizard)
                Return
            End If
            Dim strResFile As String
            Dim myDlg As New ValbeLix
            Dim strLastPath As String = AppGlobals.Settings.outputDialogPath
            myDlg.SetPath(strLastPath)
            myDlg.Filter = AddressOf LayerOut
            Dim geoFile As GeoFileItem = myDlg.Save

            If geoFile IsNot Nothing Then
                If geoFile.FileType = GeoFileType.FileGDB Then
                    ' Coverage output joins the file and layer name with LayerSign;
                    ' other formats use the file path alone.
                    strResFile = geoFile.FullFileName & AppGlobals.LayerSign & geoFile.LayerName
                    AppGlobals.Settings.outputDialogPath = geoFile.FullFileName
                Else
                    strResFile = geoFile.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(geoFile.FullFileName)
                End If
                Dim lName As String = strResFile
                Dim isOpen As Boolean = PathValidator.IsValidPath(lName, "")
                ' An existing path is checked with IsLayerFileValid. If it fails, the user is told
                ' it cannot be overwritten and the target is cleared.
                If isOpen Then
                    Dim res As Boolean = LayerService.IsLayerFileValid(strResFile)
                    If Not res Then
                        Dim vbResult = MsgBox(msgCannotOverwrite & strResFile)
                        strResFile = String.Empty
                    End If
                End If
            Else
                strResFile = String.Empty
            End If
            ' A cancelled dialog or a rejected target reaches here as an empty string, and
            ' txtResult gets whatever BuildResultPath returns for it. Setting txtResult also fires
            ' txtResult_TextChanged, so readyForProcess runs from there too.
            Dim outSHPTxt = LayerService.BuildResultPath(strResFile)
            txtResult.Text = outSHPTxt
            Call readyForProcess()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' On any exception the output box is emptied, which leaves Finish disabled on the next
            ' readiness check.
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' Call Processing
        Dim etW As New AlneRix.CYVOVOOutRun(True, strProcessingName)
        Dim strInputPoly As String = cmbLay.Text
        Dim strOutputPointsName As String = txtResult.Text

        Dim mapName As String = ""
        Dim res As Boolean = InputValidator.CheckLayerSelection(strInputPoly, mapName, "")
        ' If the input layer fails the check, ResultDialog shows mapName as the check left it, and
        ' the wizard closes without processing.
        If Not res Then
            ' view result layer
            App.AppContext.MainForms.ResultDialog.labRes.Text = mapName
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Return
        End If

        'Processing Settings
        Dim angleWay As String = cmbAngleFrom.Text
        Dim fieldNameNum As String
        Dim dNumPoints As Integer
        ' Only the visible control counts. With the box ticked, the count field is sent and the
        ' fixed count is 0. Otherwise the trimmed text is converted, for example " 25 " gives 25,
        ' and the field name is empty.
        If chkNumField.Checked Then
            ' Use num field
            fieldNameNum = cmbSize.Text
            dNumPoints = 0
        Else
            ' Get Num points
            dNumPoints = Convert.ToInt32(Trim(txtNumPoints.Text))
            fieldNameNum = String.Empty
        End If

        Dim fieldNameAngle As String
        Dim angleType As String
        Dim dAngleValue As Double
        ' Each choice is mapped to the engine's angle type. "field" sends cmbAngle's text with
        ' value 0. "value" sends the number in txtAngle, for example "45" gives 45.0, and
        ' non-numeric text gives 0. "random" sends 0. Any other text, including "zero", falls
        ' through to the zero type.
        If angleWay = strAngleField Then
            ' Definitions
            angleType = strAngleField
            fieldNameAngle = cmbAngle.Text
            dAngleValue = 0
        ElseIf angleWay = strFieldValue Then
            ' Definitions
            angleType = strFieldValue
            If IsNumeric(Trim(txtAngle.Text)) Then
                dAngleValue = Convert.ToDouble(Trim(txtAngle.Text))
            Else
                dAngleValue = 0
            End If
            fieldNameAngle = String.Empty
        ElseIf angleWay = strAngleRandom Then
            angleType = strAngleRandom
            dAngleValue = 0
            fieldNameAngle = String.Empty
        Else
            angleType = strAngleZero
            dAngleValue = 0
            fieldNameAngle = String.Empty
        End If

        Dim dMinDist As Double
        ' Unlike the angle, the minimum distance text is tested without trimming. Anything that is
        ' not numeric becomes 0.
        If IsNumeric(txtMinDist.Text) Then
            dMinDist = Convert.ToDouble(txtMinDist.Text)
        Else
            dMinDist = 0
        End If

        Dim rv As Integer = etW.UniformPointsInPolygons(strInputPoly, strOutputPointsName,
                                                        angleType, dNumPoints, fieldNameNum, dAngleValue, fieldNameAngle, dMinDist)

        ' view result layer
        If rv = 0 Then
            Call ResultStore.SaveResultPath(strOutputPointsName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = strCOMPLETED
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = strERROR
        End If
        ' The dialog opens at the wizard's position with the wizard's owner. The wizard is closed
        ' and disposed after the dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim vbRProcess = App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A new input layer reloads both field lists before the readiness check, so the check sees the
    ''' cleared count and angle fields.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        FillSizeComboboxWithFields()
        Call readyForProcess()
    End Sub


    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        Call readyForProcess()
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which sets labMessage and
    ''' disables Finish. For example, a valid input with an empty output shows "Select output
    ''' layer". Only when every check passes is the message cleared and Finish enabled.
    ''' </summary>
    Private Sub readyForProcess()
        Dim inLayerName As String = cmbLay.Text
        If Trim(inLayerName).Length = 0 Then
            labMessage.Text = msgSelectInputLayer ' "Select Input layer"
            cmdFinish.Enabled = False
            Return
        End If
        ' Block not existings layers
        Dim checkName As String = inLayerName
        Dim res As Boolean = PathValidator.IsValidPath(checkName, "")

        If Not res Then
            labMessage.Text = msgCheckLayerString 'Check layer string"
            cmdFinish.Enabled = False
            Return
        End If

        ' The units label is updated as soon as the input path is valid, even if a later check
        ' fails.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(inLayerName)
        Dim outPointName As String = txtResult.Text
        If Trim(outPointName).Length = 0 Then
            labMessage.Text = msgSelectOutputLayer 'Select output layer"
            cmdFinish.Enabled = False
            Return
        End If

        ' Check Num points
        If chkNumField.Checked Then
            ' Use num field
            If Trim(cmbSize.Text).Length = 0 Then
                labMessage.Text = "Select NumPoints field in input layer first"
                cmdFinish.Enabled = False
                Return
            End If
        Else
            ' Get Num points
            Dim dSize As Double
            If IsNumeric(Trim(txtNumPoints.Text)) Then
                dSize = Convert.ToDouble(Trim(txtNumPoints.Text))
                ' The upper bound keeps the later Convert.ToInt32 in cmdFinish_Click from
                ' overflowing. For example, "0" and "3000000000" are both rejected with the same
                ' message.
                If dSize <= 0 OrElse dSize > Integer.MaxValue Then
                    labMessage.Text = "Number of points should be greater than zero"
                    cmdFinish.Enabled = False
                    Return
                End If
            Else
                labMessage.Text = "Number of points should be greater than zero"
                cmdFinish.Enabled = False
                Return
            End If
        End If

        'Check field
        If cmbAngleFrom.Text = strAngleField Then
            ' Get field
            If Trim(cmbAngle.Text).Length = 0 Then
                labMessage.Text = "Select Angle field in input layer first"
                cmdFinish.Enabled = False
                Return
            End If
        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub

    Private Sub cmbSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSize.SelectedIndexChanged

    End Sub

    Private Sub cmbAngle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngle.SelectedIndexChanged

    End Sub

    Private Sub cmbSize_TextChanged(sender As Object, e As EventArgs) Handles cmbSize.TextChanged, cmbSize.SelectedIndexChanged
        Call readyForProcess()
    End Sub

    Private Sub cmbAngle_TextChanged(sender As Object, e As EventArgs) Handles cmbAngle.TextChanged, cmbAngle.SelectedIndexChanged
        Call readyForProcess()
    End Sub

    ''' <summary>
    ''' Fills cmbLay with loaded layers of the types in prjList. Any error is shown in a message box
    ''' and leaves the list as it is.
    ''' </summary>
    Private Sub FillInputFields()
        Dim listLays As New Collection
        Try
            listLays = LayerService.LoadLayers(prjList)
            If listLays Is Nothing Then
                Return
            End If
            If listLays.Count > 0 Then
                Dim idx As Integer
                ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
                For idx = 1 To listLays.Count
                    cmbLay.Items.Add(listLays(idx))
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub FillSizeComboboxWithFields()
        Dim strLayerIn As String = cmbLay.Text
        ' An empty layer text returns early, so the previous field lists stay in place.
        If strLayerIn.Length = 0 Then
            Return
        End If
        ' Clear existing items
        cmbSize.Items.Clear()
        cmbAngle.Items.Clear()
        cmbSize.Text = ""
        cmbAngle.Text = ""
        Dim lstFields As List(Of String)
        lstFields = FieldService.GetFieldNamesList(strLayerIn, "", False)
        If lstFields Is Nothing Then
            Return
        End If
        For Each strItem In lstFields
            ' Add field into combobox
            Dim idx As Integer
            idx = cmbSize.Items.Add(strItem)
            cmbAngle.Items.Add(strItem)
        Next strItem
    End Sub

    Private Sub chkNumField_CheckedChanged(sender As Object, e As EventArgs) Handles chkNumField.CheckedChanged
        ' Only one count input is visible at a time, matching the one that readyForProcess checks
        ' and cmdFinish_Click reads.
        If chkNumField.Checked Then
            txtNumPoints.Visible = False
            cmbSize.Visible = True
        Else
            txtNumPoints.Visible = True
            cmbSize.Visible = False
        End If
        readyForProcess()
    End Sub

    Private Sub txtNumPoints_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumPoints.KeyPress
        Dim sender_ As TextBox = sender
        Dim KeyChar As Char = e.KeyChar
        Dim res As Boolean = NativeMethods.FilterIntegerKeyChar(sender_, KeyChar)
        ' A True result marks the key as handled, so the character never reaches the count box.
        e.Handled = res
    End Sub

    Private Sub txtNumPoints_TextChanged(sender As Object, e As EventArgs) Handles txtNumPoints.TextChanged
        readyForProcess()
    End Sub

    ''' <summary>
    ''' The angle and minimum distance boxes share this filter and the TextChanged handler below.
    ''' </summary>
    Private Sub txtAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAngle.KeyPress, txtMinDist.KeyPress
        Dim sender_ As TextBox = sender
        Dim KeyChar As Char = e.KeyChar
        Dim res As Boolean = NativeMethods.FilterKeyChar(sender_, KeyChar, False)
        e.Handled = res

    End Sub

    Private Sub txtAngle_TextChanged(sender As Object, e As EventArgs) Handles txtAngle.TextChanged, txtMinDist.TextChanged
        readyForProcess()
    End Sub

    Private Sub cmbAngleFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAngleFrom.SelectedIndexChanged
        ' "zero" and "random" hide both the value box and the field list, since neither uses an
        ' angle input.
        If cmbAngleFrom.Text = strFieldValue Then
            txtAngle.Visible = True
            cmbAngle.Visible = False
        ElseIf cmbAngleFrom.Text = strAngleField Then
            txtAngle.Visible = False
            cmbAngle.Visible = True
        Else
            txtAngle.Visible = False
            cmbAngle.Visible = False
        End If
        readyForProcess()
    End Sub
End Class
