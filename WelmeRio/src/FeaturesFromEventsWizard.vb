' A Windows Forms wizard that builds features from a route event table: the user picks a polyline
' route layer, an event table, a route id field, an event field, measure fields and an output
' location, then runs the tool and sees the outcome. The constructor fills the layer and table
' combos from LayerService. The pick buttons add the chosen item to its combo and select it, which
' fires the TextChanged handlers that refill the field combos. Every input change calls
' enableStart, which alone decides whether cmdFinish is enabled. The point/line option decides
' whether one measure field or a from/to pair is required and passed on.
Imports System.IO
Imports GeoCore.Tools
Imports AlneRix
Imports GeoCore
Imports App

''' <summary>
''' High level - линейные объекты по таблице событий
''' </summary>
Public Class FeaturesFromEventsWizard

    ''' <summary>
    ''' Evaluated when the instance is created, from the workspace directory plus a resource suffix;
    ''' the constructor uses it only to build the help page path.
    ''' </summary>
    Private filePath As String = App.AppContext.Workspace.Info.DirectoryPath & Lang.c2676
    ''' <summary>
    ''' Type filter for LayerService.LoadLayers: it holds only Polyline, so cmbLay is offered line
    ''' layers only.
    ''' </summary>
    Private ilay As List(Of GeoType)
    ''' <summary>
    ''' Type filter holding only Table, used to fill cmbEventTable.
    ''' </summary>
    Private tLay As List(Of GeoType)

    ''' <summary>
    ''' The filter lists must exist before fillLayers and fillTables run, because both methods pass
    ''' them to LoadLayers.
    ''' </summary>
    Public Sub New()

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        Dim helpPath = Lng._1108 & filePath & Lng._1102
        ' The help page address is the resource prefix, the workspace-based filePath and a
        ' resource suffix joined in that order.
        helpBrowser.Navigate(helpPath)


        'Create new List
        ilay = New List(Of GeoType)
        ilay.Add(GeoType.Polyline)
        tLay = New List(Of GeoType)
        tLay.Add(GeoType.Table)

        labMessage.Text = ""

        ' Fill combos
        fillLayers()
        fillTables()

    End Sub


    ''' <summary>
    ''' Fill layers combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillLayers()
        ' Fill layers combo
        Dim LayerColl As New Collection

        ' Get alayer list
        Try
            ' LoadLayers returns a VB Collection, which is 1-based, so the loop below runs from 1
            ' to Count; a Nothing result leaves the combo empty without any message.
            LayerColl = LayerService.LoadLayers(ilay)

            ' Fill layers combo
            If LayerColl Is Nothing Then
                Exit Sub
            End If

            If LayerColl.Count > 0 Then
                For i = 1 To LayerColl.Count
                    cmbLay.Items.Add(LayerColl(i))

                Next

            End If


        Catch ex As Exception
            ' Any load failure is reported and the combo keeps whatever items were added before
            ' the exception.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)

        End Try

    End Sub
    ''' <summary>
    ''' Fill event list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillTables()
        ' Fill layers combo
        Dim LayerColl As New Collection

        'Get alayer list
        Try
            ' Same pattern as fillLayers, but filtered by tLay so only tables go into the event
            ' table combo.
            LayerColl = LayerService.LoadLayers(tLay)
            If LayerColl Is Nothing Then
                Exit Sub
            End If
            ' Fill layers combo

            If LayerColl.Count > 0 Then
                For i = 1 To LayerColl.Count
                    cmbEventTable.Items.Add(LayerColl(i))

                Next

            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)

        End Try
    End Sub

    ''' <summary>
    ''' Opens the extended dialog at the last remembered input folder. isShape limits it to polyline
    ''' items, so the layer added here matches the type of the preloaded ones.
    ''' </summary>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click
        Try


            ' Extended OpenFileDialog
            Dim fileDialog = New ValbeLix


            Dim uPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(uPath)

            fileDialog.Filter = AddressOf isShape

            fileDialog.ShowDialog()
            ' Get geo file item from dialog
            Dim geoFile = fileDialog.GeoFileItem
            ' GeoFileItem is Nothing when the user cancels, and then nothing changes.
            If geoFile Is Nothing Then
                Exit Sub
            End If

            'Get input surface layer name
            Dim lay As String = geoFile.FullFeatureName

            ' For a file geodatabase the remembered path is its full file name rather than its
            ' parent directory; for other formats it is the containing directory.
            If geoFile.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFile.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoFile.FullFileName)

            End If

            ' The item is appended even if the combo already lists it. Selecting the new last
            ' index changes the text, which fires cmbLay_TextChanged to rebuild the route id field
            ' list before enableStart runs again here.
            cmbLay.Items.Add(lay)
            Dim nItems = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = nItems
            enableStart()


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Filter for the input dialog: accepts an item only when its geometry type is Polyline.
    ''' </summary>
    Private Function isShape(gfi As GeoCore.Tools.FileItem) As Boolean
        Return gfi.GeoItem.GeoType = GeoType.Polyline
    End Function

    ''' <summary>
    ''' Filter for the output dialog: accepts file geodatabase or shapefile items.
    ''' </summary>
    Private Function isShapeOrPgTable(gfi As GeoCore.Tools.FileItem) As Boolean
        Return gfi.GeoItem.FileType = GeoFileType.FileGDB Or gfi.GeoItem.FileType = GeoFileType.Shapefile
    End Function

    ''' <summary>
    ''' An input layer must be chosen before an output can be picked.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            ' Test for layer name
            If cmbLay.Text = String.Empty Then
                MsgBox(MSG._734, , MSG._1157)
                Exit Sub
            End If

            'Extended OpenFileDialog
            Dim fileDialog = New ValbeLix()

            Dim uPath As String = AppGlobals.Settings.outputDialogPath
            fileDialog.SetPath(uPath)

            fileDialog.Filter = AddressOf isShapeOrPgTable


            ' Save returns Nothing on cancel, and geoName then becomes empty.
            Dim outgfi = fileDialog.Save()

            Dim geoName As String

            If Not outgfi Is Nothing Then

                ' Inside a file geodatabase the output is named by its feature name and the
                ' geodatabase file itself is remembered; otherwise the full file name is used and
                ' its directory is remembered.
                If outgfi.FileType = GeoFileType.FileGDB Then
                    geoName = outgfi.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = outgfi.FullFileName
                Else
                    geoName = outgfi.FullFileName
                    AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(outgfi.FullFileName)
                End If

                Dim name As String = geoName
                Dim nameExists As Boolean
                Dim res1 As Boolean = False
                ' Only when the name passes the table path check does the layer file validity
                ' check run; if that fails, the user is told and the name is cleared.
                nameExists = PathValidator.IsValidPath(name, Lang.cTable)
                If nameExists Then
                    'First - layer name can't be work copy
                    res1 = LayerService.IsLayerFileValid(geoName)
                    If Not res1 Then

                        MsgBox(Lang.c1753 & geoName)
                        geoName = String.Empty
                    End If

                End If

            Else
                geoName = String.Empty
            End If

            ' Get ref

            Dim Result As String = LayerService.BuildResultPath(geoName)

            ' An empty geoName still goes through BuildResultPath. Setting the text fires
            ' txtResult_TextChanged, so enableStart runs both there and on the next line.
            txtResult.Text = Result

            enableStart()



        Catch ex As Exception

            MsgBox(ex.Message)
            ' Clearing the result text makes enableStart report the missing output name.
            txtResult.Text = String.Empty

            Exit Sub
        End Try

    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click


        ' The run object is created before validation, so it exists even when validation fails
        ' below.
        Dim oRun = New CYVOVOOutRun(True, "Features From Events")
        Dim iLayerName As String = cmbLay.Text
        Dim eventTable As String = cmbEventTable.Text
        Dim oLayerName As String = txtResult.Text
        Dim errString As String = ""

        ' When CheckLayerSelection fails, its message is shown in the shared result dialog and the
        ' wizard closes and disposes itself instead of returning to editing.
        If Not InputValidator.CheckLayerSelection(iLayerName, errString, eventTable) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = errString
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            App.AppContext.MainForms.ResultDialog.Left = Me.Left
            App.AppContext.MainForms.ResultDialog.Top = Me.Top
            App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Dispose()
            Exit Sub

        End If


        Dim routeIdField As String = cmbRouteIdField.Text
        Dim EventFld As String = cmbEventField.Text

        Dim DefGeometry As String

        ' The geometry kind is one of two resource strings chosen by the point option.
        If opPoint.Checked Then
            DefGeometry = LangCommon.mp650
        Else
            DefGeometry = LangCommon.mp651
        End If

        Dim mfrom As String = String.Empty
        Dim mTo As String = String.Empty
        ' In point mode only cmbM is read and mTo stays empty; in line mode the from/to pair is
        ' passed.
        If opPoint.Checked Then
            mfrom = cmbM.Text

        Else
            mfrom = cmbMFrom.Text
            mTo = cmbMTo.Text
        End If

        Dim oResult As Integer = oRun.FeaturesFromRouteEvents(iLayerName, eventTable, oLayerName, routeIdField, DefGeometry,
                                                             EventFld, mfrom, mTo)

        ' A return of 0 counts as success and stores the output path; any other value clears
        ' ResultStore.ResultPath so no stale path is left.
        If oResult = 0 Then
            ResultStore.SaveResultPath(oLayerName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = LangCommon.mp11
        Else

            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = LangCommon.mp62


        End If
        ' The result dialog is placed at this form's top-left corner and given this form's owner,
        ' because this form is closed and disposed as soon as ShowDialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' The route id field list is rebuilt from the new layer before validation runs.
    ''' </summary>
    Private Sub cmbLay_TextChanged(sender As Object, e As EventArgs) Handles cmbLay.TextChanged
        fillRoutFileCombo()
        enableStart()

    End Sub

    ''' <summary>
    ''' If ERROR - inform user and disable FINISH button
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub enableStart()


        Dim iFile As String = cmbLay.Text

        ' Test for empty
        If Trim(iFile).Length = 0 Then
            labMessage.Text = Lang.c3245
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' Test for layer exists
        If Not PathValidator.IsValidPath(iFile, Lang.cTable) Then
            labMessage.Text = Lang.c3246
            cmdFinish.Enabled = False
            Exit Sub

        End If

        If Not PathValidator.IsValidPath(iFile) Then
            ' Not a known geo format
            MsgBox(Lang.c2672, MsgBoxStyle.OkOnly)
            ' Clearing the text fires cmbLay_TextChanged, which re-enters this method and stops at
            ' the empty-name check above.
            cmbLay.Text = String.Empty
            cmdFinish.Enabled = False
            Exit Sub

        End If

        Dim gFile As String = txtResult.Text


        ' Test for empty file name
        If Trim(gFile).Length = 0 Then
            labMessage.Text = Lang.c2679
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Input event tavble
        Dim iEventTalbe As String = cmbEventTable.Text

        ' Test for layer name
        If Trim(cmbEventTable.Text).Length = 0 Then
            labMessage.Text = Lang.c742
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Test for layer exists
        If Not PathValidator.IsValidPath(iEventTalbe, Lang.cTable) Then
            labMessage.Text = Lang.c743
            cmdFinish.Enabled = False
            Exit Sub

        End If

        ' Rout Id field
        If Trim(cmbRouteIdField.Text).Length = 0 Then
            labMessage.Text = Lang.c2306
            cmdFinish.Enabled = False
            Exit Sub

        End If

        ' Rotte id field in accord with layer structure
        If Not FieldService.CheckFieldExistence(iFile, Trim(cmbRouteIdField.Text)) Then
            labMessage.Text = Lang.c1923
            cmdFinish.Enabled = False
            Exit Sub

        End If

        ' Event field
        If Trim(cmbEventField.Text).Length = 0 Then
            labMessage.Text = Lang.c2307
            cmdFinish.Enabled = False
            Exit Sub

        End If

        ' Event field in accord with layer structure
        If Not FieldService.CheckFieldExistence(iEventTalbe, Trim(cmbEventField.Text)) Then
            labMessage.Text = Lang.c3260
            cmdFinish.Enabled = False
            Exit Sub

        End If

        ' Only the measure combos for the selected mode are required; the hidden ones are ignored.
        If opPoint.Checked Then
            If Trim(cmbM.Text).Length = 0 Then
                labMessage.Text = Lang.c3261
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            If Trim(cmbMFrom.Text).Length = 0 Then
                labMessage.Text = Lang.c1184
                cmdFinish.Enabled = False
                Exit Sub
            End If
            If Trim(cmbMTo.Text).Length = 0 Then
                labMessage.Text = Lang.c1185
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If


        ' Every check passed, so the message is cleared and Finish is enabled.
        labMessage.Text = ""
        cmdFinish.Enabled = True

        Exit Sub

    End Sub
    Private Sub cmdGetEventTable_Click(sender As Object, e As EventArgs) Handles cmdGetEventTable.Click
        Try


            ' Extended OpenFileDialog
            Dim fileDialog = New ValbeLix


            Dim uPath As String = AppGlobals.Settings.inputDialogPath
            fileDialog.SetPath(uPath)

            ' The chosen table is read from GeoFileItem after OpenTable returns; Nothing means the
            ' user cancelled.
            Dim geoFile = fileDialog.OpenTable()
            Dim geoFile1 = fileDialog.GeoFileItem

            If geoFile1 Is Nothing Then
                Exit Sub
            End If

            'Get input surface layer name
            Dim lay As String = geoFile1.FullFeatureName

            ' The remembered path follows the same rule as the route layer button and shares the
            ' same inputDialogPath setting.
            If geoFile1.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = geoFile1.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(geoFile1.FullFileName)

            End If

            ' Selecting the new last item fires cmbEventTable_TextChanged, which refills the event
            ' and measure field combos.
            cmbEventTable.Items.Add(lay)
            Dim nItems = cmbEventTable.Items.Count - 1
            cmbEventTable.SelectedIndex = nItems
            enableStart()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try

    End Sub

    Private Function isGeoLayer(gfi As GeoCore.Tools.FileItem) As Boolean
        Return True
    End Function

    Private Sub cmbEventTable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEventTable.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' The field combos are refilled before validation so they match the newly chosen table.
    ''' </summary>
    Private Sub cmbEventTable_TextChanged(sender As Object, e As EventArgs) Handles cmbEventTable.TextChanged

        fillEventFieldCombo()

        enableStart()

    End Sub

    Private Sub txtResult_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim txtbox = CType(sender, TextBox)
        Dim k = e.KeyChar
        ' FilterKeyChar decides whether the typed character is swallowed; setting Handled to True
        ' stops the text box from receiving it.
        e.Handled = NativeMethods.FilterKeyChar(txtbox, k, False)

    End Sub

    Private Sub Param_Changed(sender As Object, e As EventArgs)
        enableStart()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        enableStart()

    End Sub
    ''' <summary>
    ''' Fill route layer field name combo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillRoutFileCombo()

        ' Clear combo
        cmbRouteIdField.Items.Clear()

        Dim fileName As String = cmbLay.Text

        ' Test for empty
        If fileName.Length = 0 Then
            Exit Sub
        End If

        Dim Result As List(Of String)
        ' The same field selector LangCommon.s8196 is used for the event field list.
        Result = FieldService.GetFieldNamesList(fileName, LangCommon.s8196, False)
        If Result Is Nothing Then
            Exit Sub
        End If

        'Fill combo
        For Each fieldName In Result
            cmbRouteIdField.Items.Add(fieldName)
        Next

    End Sub

    Private Sub cmbRouteIdField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRouteIdField.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Handles both text and selection changes, so a typed field name or a picked one triggers
    ''' validation.
    ''' </summary>
    Private Sub cmbRouteIdField_TextChanged(sender As Object, e As EventArgs) Handles cmbRouteIdField.TextChanged, cmbRouteIdField.SelectedIndexChanged
        enableStart()
    End Sub
    Private Sub fillEventFieldCombo()
        ' Clear combo
        cmbEventField.Items.Clear()
        cmbM.Items.Clear()
        cmbMFrom.Items.Clear()
        cmbMTo.Items.Clear()

        Dim fileName As String = cmbEventTable.Text

        ' Test for empty
        If fileName.Length = 0 Then
            Exit Sub
        End If

        Dim Result As List(Of String)

        ' Event Fields
        Result = FieldService.GetFieldNamesList(fileName, LangCommon.s8196, False)
        If Result Is Nothing Then
            Exit Sub
        End If

        'Fill EventFieldCombo
        For Each fieldName In Result
            cmbEventField.Items.Add(fieldName)
        Next

        ' M fields
        Result = FieldService.GetFieldNamesList(fileName, LangCommon.s8183, False)
        If Result Is Nothing Then
            Exit Sub
        End If

        'Fill M combos
        For Each fieldName In Result
            cmbM.Items.Add(fieldName)
            cmbMFrom.Items.Add(fieldName)
            cmbMTo.Items.Add(fieldName)
        Next

    End Sub


    Private Sub cmbEventField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEventField.SelectedIndexChanged
        enableStart()
    End Sub
    ''' <summary>
    ''' Handles clicks on both option buttons. If neither is checked, point mode is forced as the
    ''' default.
    ''' </summary>
    Private Sub opPoint_Click(sender As Object, e As EventArgs) Handles opPoint.Click, opLine.Click

        If opPoint.Checked Then
            cmbM.Visible = True
            cmbMFrom.Visible = False
            cmbMTo.Visible = False
            labM.Visible = True
            labMFrom.Visible = False
            labMTo.Visible = False
        Else
            If opLine.Checked Then
                cmbM.Visible = False
                cmbMFrom.Visible = True
                cmbMTo.Visible = True
                labM.Visible = False
                labMFrom.Visible = True
                labMTo.Visible = True
            Else
                ' Set default configuration
                opPoint.Checked = True
                cmbM.Visible = True
                cmbMFrom.Visible = False
                cmbMTo.Visible = False
                labM.Visible = True
                labMFrom.Visible = False
                labMTo.Visible = False

            End If
        End If

        ' Validation runs again because the set of required measure fields depends on the mode.
        enableStart()
    End Sub

    ''' <summary>
    ''' A changed measure selection may complete or break the inputs, so Finish is rechecked.
    ''' </summary>
    Private Sub cmbM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbM.SelectedIndexChanged
        enableStart()
    End Sub

    Private Sub cmbMFrom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMFrom.SelectedIndexChanged
        enableStart()
    End Sub

    Private Sub cmbMTo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMTo.SelectedIndexChanged
        enableStart()
    End Sub
End Class
