' Collects the inputs for calibrating polyline routes against a layer of reference points, then
' runs the calibration through CYVOVOOutRun.CalibrateRoutes. The constructor fills the input and
' reference combos with loaded polyline and point layers, and browse buttons can add more layers
' through a file dialog. Almost every control change calls SetParam, which checks the inputs in a
' fixed order, shows the first problem in labMessage and enables cmdFinish only when every check
' passes. A layer text change first refills that layer's field combos, so SetParam validates
' against fresh field lists. On finish, the handler reads the controls, runs the calibration,
' records or clears the result path, shows the shared result dialog and closes the wizard.
Imports AlneRix
Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Imports App

Public Class CalibrateRoutesWizard

#Region "Declararzione variabili"
    ''' <summary>
    ''' Workspace directory joined with a looked-up string; the constructor appends the help page
    ''' file name to it to build the help URL.
    ''' </summary>
    Private helpPath As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers for the input combo; the constructor puts
    ''' only Polyline in it, matching FilterLay.
    ''' </summary>
    Private m_vt As List(Of GeoType)
    ''' <summary>
    ''' Geometry types for the reference combo; only Point is added, matching FilterRefLay.
    ''' </summary>
    Private m_vtRef As List(Of GeoType)
#End Region

#Region "Inizializzazione"
    Public Sub New()

        InitializeComponent()
        Dim url As String = StringTable.Lookup(26263) & helpPath & "wizard_calibrateroutes.htm"
        helpBrowser.Navigate(url)

        ' Both lists must be filled before FillInputLayer and FillRefLayer run, because those pass
        ' them straight to LoadLayers.
        m_vt = New List(Of GeoType)
        m_vt.Add(GeoType.Polyline)
        m_vtRef = New List(Of GeoType)
        m_vtRef.Add(GeoType.Point)
        labMessage.Text = ""
        FillInputLayer()
        FillRefLayer()
    End Sub
#End Region

#Region "Funzioni e routine Private"
    ''' <summary>
    ''' Loads the layers matching m_vt and appends each one to cmbLay. The Collection is 1-based, so
    ''' the loop runs from 1 to Count. A Nothing or empty result adds nothing. An exception shows
    ''' its message and leaves any items already added in place.
    ''' </summary>
    Private Sub FillInputLayer()
        Dim col As Collection = New Collection
        Try
            col = LayerService.LoadLayers(m_vt)
            If col IsNot Nothing Then
                Select Case col.Count
                    Case > 0
                        For i As Integer = 1 To col.Count
                            cmbLay.Items.Add(col.Item(i))
                        Next
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as FillInputLayer, but uses m_vtRef (points) and fills cmbRefLay.
    ''' </summary>
    Private Sub FillRefLayer()
        Dim col As Collection = New Collection
        Try
            col = LayerService.LoadLayers(m_vtRef)
            If col IsNot Nothing Then
                Select Case col.Count
                    Case > 0
                        For i As Integer = 1 To col.Count

                            cmbRefLay.Items.Add(col.Item(i))
                        Next
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region


#Region "Gestione wizard"
    ''' <summary>
    ''' Opens the file dialog at the remembered input path, filtered to polylines. If an item is
    ''' chosen, its feature name is appended to cmbLay and selected. The path remembered is the
    ''' geodatabase itself for a file geodatabase, and otherwise the containing folder, so the next
    ''' browse opens there.
    ''' </summary>
    Private Sub AddInputLay(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim FilenameEx As String
            Dim fileDlg As ValbeLix = New ValbeLix
            Dim actPath As String = AppGlobals.Settings.inputDialogPath
            fileDlg.SetPath(actPath)
            fileDlg.Filter = AddressOf FilterLay
            fileDlg.ShowDialog()
            Dim CurItem As GeoFileItem = fileDlg.GeoFileItem
            If CurItem IsNot Nothing Then
                FilenameEx = CurItem.FullFeatureName
                If CurItem.FileType = GeoFileType.FileGDB Then
                    AppGlobals.Settings.inputDialogPath = CurItem.FullFileName
                Else
                    AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(CurItem.FullFileName)
                End If
                cmbLay.Items.Add(FilenameEx)
                Dim last As Integer = cmbLay.Items.Count - 1
                ' Selecting the new last item changes cmbLay's text, which refills the route id
                ' fields via txtLaySeletedIndexChanged when the text differs; SetParam is then
                ' called directly as well.
                cmbLay.SelectedIndex = last
                SetParam()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts only polyline items, so the browse adds the same kind of layer the constructor
    ''' loads.
    ''' </summary>
    Private Function FilterLay(ByVal pGeoFileItem As GeoCore.Tools.FileItem) As Boolean
        Return pGeoFileItem.GeoItem.GeoType = GeoCore.GeoType.Polyline
    End Function
    ''' <summary>
    ''' Used by the output save dialog: accepts file geodatabase or shapefile targets.
    ''' </summary>
    Private Function FilterSave(ByVal pGeoFileItem As GeoCore.Tools.FileItem) As Boolean
        Return pGeoFileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or pGeoFileItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function
#End Region

    ''' <summary>
    ''' Finish handler. It reads every control, repeats the layer selection check and runs the
    ''' calibration. If InputValidator rejects the layers, its message is shown in the result dialog
    ''' and the wizard is closed and disposed without running anything.
    ''' </summary>
    Private Sub cmddefineOK(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click


        Dim outRun As New CYVOVOOutRun(True, StringTable.Lookup(23134))

        'layer di input
        Dim layName As String = cmbLay.Text

        'reference layer (calibration points)
        Dim layNameRef As String = cmbRefLay.Text

        'Nome out layer
        Dim outName As String = txtResult.Text

        Dim msg As String = ""
        If Not InputValidator.CheckLayerSelection(layName, msg, layNameRef) = True Then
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


        'Se tutto OK passo CYVOVOOutRun i parametri
        'Nome del campo contenente il riferimento ai route
        Dim refrouteFIELD As String = cmbRouteIdField.Text

        'Nome del campo contenente il riferimento al link della reference
        Dim pointLinkIdFIELD As String = cmbPointLinkField.Text
        ' op0 gives False and op1 gives True; if neither is checked, the Boolean keeps its default
        ' False.
        Dim fromM0 As Boolean
        If op0.Checked = True Then
            fromM0 = False
        ElseIf op1.Checked = True Then
            fromM0 = True
        End If


        'nome del campo contenente le distanze
        Dim rdistanceFIELD As String = cmbM.Text

        'tolleranza
        Dim distance As Double
        ' A non-numeric tolerance makes the handler return silently and leaves the wizard open;
        ' SetParam normally keeps cmdFinish disabled in that case.
        If IsNumeric(txtTolerance.Text) Then
            distance = CType(txtTolerance.Text, Double)
        Else
            Exit Sub
        End If

        ' Starts with the same lookup that opStart0 selects, so that value also applies when
        ' neither start option is checked.
        Dim strtPt As String = StringTable.Lookup(74348)

        If opStart0.Checked Then
            strtPt = StringTable.Lookup(74348)
        ElseIf opStart1.Checked Then
            strtPt = StringTable.Lookup(74365)
        End If

        Dim bfor As Boolean = chkBefore.Checked
        Dim between As Boolean = chkBetween.Checked
        Dim aft As Boolean = chkAfter.Checked
        Dim gapsIgnore As Boolean = chkIgnoreGaps.Checked
        ' A return of 0 counts as success; any other value counts as failure.
        Dim res As Integer = outRun.CalibrateRoutes(layName, layNameRef, outName, refrouteFIELD, pointLinkIdFIELD, _
                                                strtPt, distance, fromM0, rdistanceFIELD, bfor, between, aft, gapsIgnore)
        ' On success the output name is saved through ResultStore. On failure ResultPath is
        ' emptied, so no earlier output path stays recorded.
        If res = 0 Then
            ResultStore.SaveResultPath(outName)
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If
        'show results
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdCloseOK(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Left empty; refilling and validation happen in the TextChanged handler below.
    ''' </summary>
    Private Sub cmbLaySelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Refills the route id field list before validating, so the field existence check runs against
    ''' the newly chosen layer.
    ''' </summary>
    Private Sub txtLaySeletedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        FillOIDOutField()
        SetParam()
    End Sub

    ''' <summary>
    ''' Picks the output target. An input layer must be chosen first. The save dialog opens at the
    ''' remembered output path and is filtered by FilterSave.
    ''' </summary>
    Private Sub Result(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            If cmbLay.Text = String.Empty Then
                MsgBox(StringTable.Lookup(71025), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim FilenameEx As String
            Dim fileDlg As ValbeLix = New ValbeLix
            Dim actPath As String = AppGlobals.Settings.outputDialogPath
            fileDlg.SetPath(actPath)
            fileDlg.Filter = AddressOf FilterSave
            Dim CurItem As GeoFileItem = fileDlg.Save()

            If CurItem IsNot Nothing Then
                ' A geodatabase output uses the feature name and remembers the geodatabase path.
                ' Other outputs use the file name and remember its folder.
                If CurItem.FileType = GeoFileType.FileGDB Then
                    FilenameEx = CurItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = CurItem.FullFileName
                Else
                    FilenameEx = CurItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(CurItem.FullFileName)
                End If

                ' Only a name that passes IsValidPath with this lookup is checked by
                ' IsLayerFileValid; if that check fails, the message is shown and the name is
                ' emptied.
                If PathValidator.IsValidPath(FilenameEx, StringTable.Lookup(1586)) Then
                    Dim res As Boolean = LayerService.IsLayerFileValid(FilenameEx)
                    If res = False Then
                        MsgBox(StringTable.Lookup(45431) & FilenameEx)
                        FilenameEx = String.Empty
                    End If
                End If
            Else
                ' A cancelled dialog gives an empty name.
                FilenameEx = String.Empty
            End If
            ' BuildResultPath is applied in every case, including an empty name. Writing txtResult
            ' also fires txtResultTextChanged, so SetParam runs twice.
            Dim chckFilename As String = LayerService.BuildResultPath(FilenameEx)

            txtResult.Text = chckFilename
            SetParam()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub txtResultTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        SetParam()
    End Sub

#Region "gestione dei riferimenti della route"
    ''' <summary>
    ''' Same flow as AddInputLay, for point reference layers. It shares inputDialogPath with the
    ''' input browse, so either dialog opens where the last one left off. Cancelling returns before
    ''' SetParam.
    ''' </summary>
    Private Sub AddRefLay(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim FilenameEx As String
            Dim fileDlg As ValbeLix = New ValbeLix
            Dim actPath As String = AppGlobals.Settings.inputDialogPath
            fileDlg.SetPath(actPath)
            fileDlg.Filter = AddressOf FilterRefLay
            fileDlg.ShowDialog()
            Dim CurItem As GeoFileItem = fileDlg.GeoFileItem
            If CurItem Is Nothing Then
                Exit Sub
            Else
                FilenameEx = CurItem.FullFeatureName
                If CurItem.FileType = GeoFileType.FileGDB Then
                    AppGlobals.Settings.inputDialogPath = CurItem.FullFileName
                Else
                    AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(CurItem.FullFileName)
                End If
                'Add path and layer into combo list
                cmbRefLay.Items.Add(FilenameEx)
                Dim last As Integer = cmbRefLay.Items.Count - 1
                cmbRefLay.SelectedIndex = last

            End If
            SetParam()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only point layers (the calibration points) are offered as reference.
    ''' </summary>
    Private Function FilterRefLay(ByVal pGeoFileItem As GeoCore.Tools.FileItem) As Boolean
        Select Case pGeoFileItem.GeoItem.GeoType
            Case GeoCore.GeoType.Point
                Return True
            Case Else
                Return False
        End Select
    End Function

#End Region

#Region "SetParam"
    ''' <summary>
    ''' Validates in a fixed order and stops at the first failure, which writes labMessage and
    ''' disables cmdFinish. The order is: input layer, output name, reference layer, tolerance,
    ''' route id field in the input layer, point link field in the reference layer, and, with op0,
    ''' the measure field in the reference layer. Only reaching the end clears the message and
    ''' enables cmdFinish.
    ''' </summary>
    Private Sub SetParam()

        Dim layName As String = cmbLay.Text
        If Trim(layName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(71074)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(layName, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(71121)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        'verifica che sia genenrata
        If Not PathValidator.IsValidPath(layName) Then
            MsgBox(StringTable.Lookup(71182))
            cmbLay.Text = String.Empty
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'verifica che sia stato definito un nome per la output layer 
        Dim outName As String = txtResult.Text
        If Trim(outName).Length = 0 Then
            labMessage.Text = StringTable.Lookup(45796)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim LayNameRef As String = cmbRefLay.Text
        If Trim(cmbRefLay.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(74380)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not PathValidator.IsValidPath(LayNameRef, StringTable.Lookup(1586)) Then
            labMessage.Text = StringTable.Lookup(74443)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The units label is refreshed from the input layer before the tolerance is checked. The
        ' tolerance must be numeric and strictly positive: "0" and "-1" fail, "0.5" passes.
        lblUnits.Text = LayerService.GetLayerSrefLinearUnits(layName)
        If IsNumeric(Trim(txtTolerance.Text)) Then
            Dim tolerance As Double = Convert.ToDouble(Trim(txtTolerance.Text))
            If tolerance <= 0 Then
                labMessage.Text = StringTable.Lookup(47655)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            labMessage.Text = StringTable.Lookup(47655)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Controllo che sia stato definito il nome del campo contenente il riferimento al route
        If Trim(cmbRouteIdField.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(70324)
            cmdFinish.Enabled = False
            Exit Sub
        End If


        ' Existence is checked against the input layer, since the route id field belongs to the
        ' routes.
        If Not FieldService.CheckFieldExistence(layName, Trim(cmbRouteIdField.Text)) Then
            labMessage.Text = StringTable.Lookup(71235)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        'Controllo che sia stato definito il nome del campo contenete il riferimento 
        'al link della reference
        If Trim(cmbPointLinkField.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(71316)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If Not FieldService.CheckFieldExistence(LayNameRef, Trim(cmbPointLinkField.Text)) Then
            labMessage.Text = StringTable.Lookup(71369)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' When the reference layer fails the single-argument check, op0 is forced on and op1
        ' disabled, so the distance-field mode is the only choice.
        If Not PathValidator.IsValidPath(LayNameRef) Then
            op0.Checked = True
            op1.Enabled = False
        Else
            op1.Enabled = True
        End If

        ' cmbM is shown and required only with op0. With op1 it is hidden and skipped, although
        ' the finish handler still passes its text.
        If op0.Checked = True Then
            cmbM.Visible = True
            If Trim(cmbM.Text).Length = 0 Then
                labMessage.Text = StringTable.Lookup(74514)
                cmdFinish.Enabled = False
                Exit Sub
            End If
            If Not FieldService.CheckFieldExistence(LayNameRef, Trim(cmbM.Text)) Then
                labMessage.Text = StringTable.Lookup(74549)
                cmdFinish.Enabled = False
                Exit Sub
            End If
        Else
            cmbM.Visible = False
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub
#End Region


#Region "gestione del campo legato al link della reference"
    Private Sub cmbRefLayerIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Refills the point link and measure field lists from the new reference layer, then
    ''' revalidates.
    ''' </summary>
    Private Sub cmbRefLayerTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        FillPointLinkField()
        SetParam()
    End Sub
#End Region

#Region "Gestione della distanza tra pto e pto di event sulla linea"

    ''' <summary>
    ''' Each typed character goes to NativeMethods.FilterKeyChar; when it returns True, the key is
    ''' marked handled and is not entered into the box.
    ''' </summary>
    Private Sub txttolerance_keyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tx As TextBox = sender
        Dim c As Char = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(tx, c, False)
    End Sub
    Private Sub txttolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        SetParam()
    End Sub

#End Region

#Region "popolamento list box field name riferimento al route"
    'funzione che mette in cmbRouteIdField la lista dei possibili campi
    Private Sub FillOIDOutField()
        ' Cleared first, so fields from the previous layer don't remain when the new layer is
        ' empty or yields no field list.
        cmbRouteIdField.Items.Clear()


        'Leggo layer di input
        Dim lay As String = cmbLay.Text

        If lay.Length = 0 Then
            Exit Sub
        End If
        ' Field names are filtered by the same lookup string that FillPointLinkField uses for the
        ' point link list.
        Dim colList As List(Of String) = FieldService.GetFieldNamesList(lay, StringTable.Lookup(8196), False)
        If colList Is Nothing Then
            Exit Sub
        End If
        For Each FieldName As String In colList
            cmbRouteIdField.Items.Add(FieldName)

        Next

    End Sub
    Private Sub cmbOIDOUTIndexChanged(sender As Object, e As EventArgs) Handles cmbRouteIdField.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Handles both events, so typed and picked field names both revalidate; the empty handler
    ''' above also subscribes to SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbOIDOutTextChanged(sender As Object, e As EventArgs) Handles cmbRouteIdField.TextChanged, cmbRouteIdField.SelectedIndexChanged
        SetParam()
    End Sub
#End Region

#Region "popolamento del Point link field"
    ''' <summary>
    ''' Both combos are cleared first. The point link list uses the 8196 filter and the measure list
    ''' the 8183 filter. If the first list is Nothing, the measure list stays empty as well.
    ''' </summary>
    Private Sub FillPointLinkField()
        cmbPointLinkField.Items.Clear()
        cmbM.Items.Clear()

        'Leggo layer  di riferimento (routes)
        Dim layRef As String = cmbRefLay.Text
        If layRef.Length = 0 Then
            Exit Sub
        End If

        Dim colList As List(Of String) = FieldService.GetFieldNamesList(layRef, StringTable.Lookup(8196), False)
        If colList Is Nothing Then
            Exit Sub
        End If
        For Each FieldName As String In colList
            Dim idx As Integer = cmbPointLinkField.Items.Add(FieldName)
        Next
        colList = FieldService.GetFieldNamesList(layRef, StringTable.Lookup(8183), False)
        If colList Is Nothing Then
            Exit Sub
        End If
        For Each FieldName As String In colList
            Dim idx As Integer = cmbM.Items.Add(FieldName)
        Next

    End Sub
    Private Sub cmbPointLinkFieldSelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPointLinkField.SelectedIndexChanged
    End Sub
    Private Sub cmbPointLinkFieldTextChanged(sender As Object, e As EventArgs) Handles cmbPointLinkField.TextChanged, cmbPointLinkField.SelectedIndexChanged
        SetParam()
    End Sub
#End Region

    ''' <summary>
    ''' Revalidating here switches cmbM's visibility and requirement when op0 is toggled; only op0's
    ''' change event is handled.
    ''' </summary>
    Private Sub op0_CheckedChanged(sender As Object, e As EventArgs) Handles op0.CheckedChanged
        SetParam()
    End Sub


    ''' <summary>
    ''' Only selection changes of cmbM revalidate; a typed measure name is picked up the next time
    ''' another handler calls SetParam.
    ''' </summary>
    Private Sub cmbM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbM.SelectedIndexChanged
        SetParam()
    End Sub
End Class
