' A wizard form that collects a point layer, a result path, three numeric field names and two
' option choices, then passes them to PointsToPieSegments and reports the outcome in the shared
' result dialog. The constructor fills LayerCombo with point layers and points the help browser at
' a page. Picking or typing a layer refills the three field combos from that layer's numeric
' fields. Each change to the layer, the result text or a field selection reruns
' CheckResultFileName, which enables cmdFinish only when all of those inputs pass. The last dialog
' folders are kept in AppGlobals.Settings and updated after each file pick.
Imports GeoCore, GeoCore.Tools
Imports App
Public Class Points2PiesWizard
    ''' <summary>
    ''' Built when the form instance is created, before Sub New runs, so the workspace info must
    ''' already be available.
    ''' </summary>
    Private helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & ETGAPPHELPFILENAME
    ''' <summary>
    ''' Passed to LayerService.LoadLayers, so the combo starts with layers of these types; only
    ''' GeoType.Point is added.
    ''' </summary>
    Private sourceLayerTypes As List(Of GeoType)  ' Source layers types

    Sub New()
        InitializeComponent()
        ' Set help file name
        Dim LocStr As String = htmStartTag & helpFile & htmEndTag
        ' The page address is the help path placed between the start and end tag strings.
        helpBrowser.Navigate(LocStr)
        ' Set list layers types
        sourceLayerTypes = New List(Of GeoType)
        sourceLayerTypes.Add(GeoType.Point)
        ' Set start message
        Me.labMessage.Text = ""
        ' Fill lists
        FillLinesList()
    End Sub

#Region "From Control"

    ''' <summary>
    ''' The picked layer is appended to LayerCombo and selected, so the field combos and the Finish
    ''' state follow from the new text.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try
            Dim openFD As New Tools.ValbeLix
            Dim settingsFolder As String = AppGlobals.Settings.inputDialogPath
            openFD.SetPath(settingsFolder)
            openFD.Filter = AddressOf IsPoint
            openFD.ShowDialog()
            Dim fi As GeoFileItem = openFD.GeoFileItem
            ' A cancelled pick returns here and leaves the combo and the saved folder unchanged.
            If fi Is Nothing Then Return
            Dim fName As String = fi.FullFeatureName
            ' For a FileGDB the container path itself is remembered, so the next dialog opens
            ' inside it; for other types the file's parent directory is remembered.
            If fi.FileType = GeoFileType.FileGDB Then
                ' Lay is table (dBase, mdb, sqlLite,...) Set features table as input directory
                AppGlobals.Settings.inputDialogPath = fi.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
            End If
            ' Add resut  to list of available  values
            LayerCombo.Items.Add(fName)
            ' The new item is always last, so its index is Count - 1: with two existing entries it
            ' lands at index 2. Duplicates are not checked, so picking the same layer twice adds a
            ' second entry.
            Dim itemNumber As Integer = LayerCombo.Items.Count - 1
            ' Set selected to added  value
            LayerCombo.SelectedIndex = itemNumber
            CheckResultFileName()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used as the open dialog's filter delegate; only point layers pass.
    ''' </summary>
    Private Function IsPoint(ByVal f As Tools.FileItem) As Boolean
        Return f.GeoItem.GeoType = GeoType.Point
    End Function

    Private Function IsFileLayer(ByVal f As Tools.FileItem) As Boolean
        ' Used as the save dialog's filter, so only FileGDB and Shapefile targets pass. Or
        ' evaluates both comparisons.
        Return f.GeoItem.FileType = GeoFileType.FileGDB Or f.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            ' The output cannot be chosen until some source layer text is present; only emptiness
            ' is checked here.
            If LayerCombo.Text = String.Empty Then
                MsgBox(My.Resources.selectSourceLayer, , My.Resources.errorHeader)
                Exit Sub
            End If
            Dim outFD As New ValbeLix
            Dim settingsFolder As String = AppGlobals.Settings.outputDialogPath
            outFD.SetPath(settingsFolder)
            outFD.Filter = AddressOf IsFileLayer
            ' Returns Nothing when the dialog is cancelled, which leads to the empty-name branch
            ' below.
            Dim fi As GeoFileItem = outFD.Save
            Dim fName As String
            If fi IsNot Nothing Then
                If fi.FileType = GeoFileType.FileGDB Then
                    ' A FileGDB target is named as container path, then AppGlobals.LayerSign, then
                    ' layer name.
                    fName = fi.FullFileName & AppGlobals.LayerSign & fi.LayerName
                    AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    fName = fi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
                End If
                ' Test - file exists
                Dim isExists As Boolean = PathValidator.IsValidPath(fName)
                ' An existing target goes through IsLayerFileValid; on False the user is told and
                ' the name is cleared, so BuildResultPath gets String.Empty.
                If isExists Then
                    Dim isDeleted As Boolean = LayerService.IsLayerFileValid(fName)
                    If Not isDeleted Then
                        MsgBox(My.Resources.cannotDeleteFile & fName)
                        fName = String.Empty
                    End If
                End If
            Else
                ' File is not selected
                fName = String.Empty
            End If
            Dim outFile As String = LayerService.BuildResultPath(fName)
            Me.txtResult.Text = outFile
            ' Setting txtResult.Text also raises txtResult_TextChanged, so the check can run twice
            ' here.
            CheckResultFileName()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the result box makes the next check disable Finish.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim toolsTool As New AlneRix.CYVOVOOutRun(True, "From Points to Pies List")
        ' The layer combo text is passed first and the result path second to both
        ' CheckLayerSelection and PointsToPieSegments.
        Dim p_OutputFileName As String = LayerCombo.Text()
        Dim p_InputFileName As String = txtResult.Text()
        Dim firm_name As String = ""
        ' test result file
        Dim resTest As Boolean = InputValidator.CheckLayerSelection(p_OutputFileName, firm_name, "")
        If Not resTest Then
            ' Error in parameters
            App.AppContext.MainForms.ResultDialog.labRes.Text = firm_name
            Dim res_dialog As DialogResult
            ' The result dialog is placed at the wizard's top-left and given the wizard's owner
            ' before being shown modally; the wizard then closes and disposes itself.
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            res_dialog = App.AppContext.MainForms.ResultDialog.ShowDialog()
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
        ' Get type of angle
        Dim LowArcType As String
        ' Four radio buttons map to four code strings; any state other than the first three
        ' checked, including none checked, yields the last code.
        If Me.opType0.Checked = True Then
            LowArcType = "Азим"
        ElseIf Me.opType1.Checked = True Then
            LowArcType = "ВЮ"
        ElseIf Me.opType2.Checked = True Then
            LowArcType = "ЮА"
        Else
            LowArcType = "ВС"
        End If
        ' Get units of angle
        Dim DirArcType As String
        ' Five unit options map to five code strings, with "grad" as the fallback when none of the
        ' first four is checked.
        If Me.opUnit0.Checked = True Then
            DirArcType = "deg"
        ElseIf Me.opUnit1.Checked = True Then
            DirArcType = "'.'."
        ElseIf Me.opUnit2.Checked = True Then
            DirArcType = "'"
        ElseIf Me.opUnit3.Checked = True Then
            DirArcType = """"
        Else
            DirArcType = "grad"
        End If
        Dim DirField As String = cmbDir.Text()
        Dim DistField As String = cmbDist.Text()
        Dim AngField As String = AngleCombo.Text()
        ' Call function get pies
        Dim funRes As Integer = toolsTool.PointsToPieSegments(p_OutputFileName, p_InputFileName,
                                                           DirField, DistField, AngField,
                                      LowArcType, DirArcType)
        ' A return of 0 is the only success case: the result path is saved; any other value clears
        ' ResultStore.ResultPath.
        If funRes = 0 Then
            ' Result is ok
            ResultStore.SaveResultPath(p_InputFileName)
            ' Set ok status
            App.AppContext.MainForms.ResultDialog.labRes.Text = g.m.res_ok
        Else
            ResultStore.ResultPath = ""
            ' Error in function
            App.AppContext.MainForms.ResultDialog.labRes.Text = g.m.res_er
        End If
        ' The dialog is shown in both outcomes, after which the wizard is closed and disposed, so
        ' Finish runs once per wizard instance.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
#End Region

#Region " Control changed "
    Private Sub LayerCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LayerCombo.SelectedIndexChanged
        ' Input layer is changed
    End Sub

    ''' <summary>
    ''' Any text change, including typing, clears and refills the field combos, so field selections
    ''' must be made again after the layer changes.
    ''' </summary>
    Private Sub LayerCombo_TextChanged(sender As Object, e As EventArgs) Handles LayerCombo.TextChanged
        ' fill fields combo to table fields
        InitFieldsCombos()
        CheckResultFileName()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        CheckResultFileName()
    End Sub

    Private Sub FieldCombos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AngleCombo.SelectedIndexChanged,
                                                                                          cmbDist.SelectedIndexChanged,
                                                                                          cmbDir.SelectedIndexChanged
        CheckResultFileName()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure sets the message and disables Finish. For
    ''' example, a valid layer with an empty result box shows resultFileNotDefined whatever the
    ''' field combos hold. Trim makes whitespace-only text count as empty.
    ''' </summary>
    Private Sub CheckResultFileName()
        Dim layName As String = Me.LayerCombo.Text()
        If Trim(layName).Length = 0 Then
            ' Message - layer not selected
            Me.labMessage.Text = My.Resources.layerNotSelected
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        ' test  input layer exists
        Dim exLay As Boolean = PathValidator.IsValidPath(layName)
        If exLay = False Then
            ' Layer not exists
            Me.labMessage.Text = My.Resources.layerNotExists
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        Dim outName As String = Me.txtResult.Text()
        If Trim(outName).Length = 0 Then
            Me.labMessage.Text = My.Resources.resultFileNotDefined
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        ' The three field checks only test for empty text; the same field may be chosen in all
        ' three combos.
        If Trim(cmbDir.Text).Length = 0 Then
            Me.labMessage.Text = "Поле Азимута не выбрано"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(cmbDist.Text).Length = 0 Then
            Me.labMessage.Text = "Поле Расстояния не выбрано"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        If Trim(AngleCombo.Text).Length = 0 Then
            Me.labMessage.Text = "Поле Области земель не выбрано"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

#End Region

    ''' <summary>
    ''' Adds each layer from LoadLayers to LayerCombo; a Nothing or empty collection adds nothing.
    ''' </summary>
    Private Sub FillLinesList()
        Dim lays As New Collection
        Try

            lays = LayerService.LoadLayers(sourceLayerTypes)

            If lays IsNot Nothing Then
                If lays.Count > 0 Then
                    Dim layCount As Integer = lays.Count
                    ' Collection indexes start at 1. Any exception is shown in a message box,
                    ' leaving whatever items were added so far.
                    For layNum As Integer = 1 To layCount
                        LayerCombo.Items.Add(lays.Item(layNum))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub InitFieldsCombos()
        Dim layName As String = LayerCombo.Text()
        ' An empty layer text returns before clearing, so the previous field lists and selections
        ' stay.
        If layName.Length = 0 Then
            ' Layer name not defined
            Exit Sub
        End If
        Dim lType As List(Of String) = Nothing
        ' Delete all combo items
        cmbDist.Items.Clear()
        AngleCombo.Items.Clear()
        cmbDir.Items.Clear()
        cmbDist.Text = ""
        AngleCombo.Text = ""
        cmbDir.Text = ""
        ' One numeric field list fills all three combos identically.
        lType = FieldService.GetFieldNamesList(layName, numericFields, False)
        ' With no field list the combos stay cleared, so CheckResultFileName keeps Finish
        ' disabled.
        If lType Is Nothing Then Exit Sub
        For Each s As String In lType
            ' Add resut  to list of available texts
            cmbDist.Items.Add(s)
            AngleCombo.Items.Add(s)
            cmbDir.Items.Add(s)
        Next
    End Sub

    Private Sub opType0_CheckedChanged(sender As Object, e As EventArgs) Handles opType0.CheckedChanged
    End Sub

    ''' <summary>
    ''' The direction label shows the Tag of the checked type option, using the same fallback order
    ''' as cmdFinish_Click: if none of the first three is checked, opType3's Tag is used.
    ''' </summary>
    Private Sub opType_Click(sender As Object, e As EventArgs) Handles opType0.Click,
                                                                       opType1.Click,
                                                                       opType2.Click,
                                                                       opType3.Click
        ' Change dir  type text
        If Me.opType0.Checked = True Then
            Me.labDirType.Text = Me.opType0.Tag.ToString
        ElseIf Me.opType1.Checked = True Then
            Me.labDirType.Text = Me.opType1.Tag.ToString
        ElseIf Me.opType2.Checked = True Then
            Me.labDirType.Text = Me.opType2.Tag.ToString
        Else
            Me.labDirType.Text = Me.opType3.Tag.ToString
        End If
    End Sub

End Class

''' <summary>
''' The bare names Points2PiesWizard reads: the help page parts give their own names as text, as
''' hidden strings give their keys; numericFields is FieldService's filter word for numeric fields.
''' </summary>
Friend Module Points2PiesNames
    Friend Const ETGAPPHELPFILENAME As String = "ETGAPPHELPFILENAME"
    Friend Const htmStartTag As String = "htmStartTag"
    Friend Const htmEndTag As String = "htmEndTag"
    Friend Const numericFields As String = "Numeric"
End Module
