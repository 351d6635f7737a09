' Runs a point-intersection step from a form: the user picks an input polygon layer, a polygon or
' polyline reference layer and an output name, then launches the operation and sees the outcome in
' the shared result dialog. The constructor sets up the help page and the geometry-type lists,
' then fills both combos from LayerService. Browse buttons open ValbeLix dialogs with filter
' functions, remember the last folder in AppGlobals.Settings and select the chosen name. Every
' change to a combo or the output box runs InitState, which decides whether the finish button is
' enabled.
Imports App
Imports GeoCore
Imports GeoCore.Tools
Public Class PointIntersectionWizard
    ''' <summary>
    ''' Workspace directory followed by the help subfolder from the resources; it is used only in
    ''' the constructor to build the help page address.
    ''' </summary>
    Private m_WizHelpPath As String
    Sub New()
        'inizializza l'ipertesto
        m_WizHelpPath = App.AppContext.Workspace.Info.DirectoryPath & My.Resources.UsrHlpDir_PointIntersectionWizard
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' The address is a prefix resource, then the help folder, then the page name; navigation
        ' comes after InitializeComponent because helpBrowser exists only from that point.
        Dim webPageName As String = My.Resources.strHFILE & m_WizHelpPath & My.Resources.UsrHlpHtml_Lico
        Call helpBrowser.Navigate(webPageName)

        ' Aggiungere eventuali inizializzazioni dopo la chiamata a InitializeComponent().
        m_outGeoTypes = New List(Of GeoType)
        ' Both lists must be filled before InitLayCombo and InitRefLayCombo run at the end of the
        ' constructor, since those pass them to LoadLayers; the input combo accepts polygons only,
        ' and the reference combo accepts polygons and polylines.
        m_outGeoTypes.Add(GeoType.Polygon)
        m_refGeoTypes = New List(Of GeoType)
        m_refGeoTypes.Add(GeoType.Polygon)
        m_refGeoTypes.Add(GeoType.Polyline)
        labMessage.Text = ""

        Call InitLayCombo()
        Call InitRefLayCombo()
    End Sub
    ''' <summary>
    ''' Geometry types passed to LayerService.LoadLayers to fill cmbLay, the input-layer combo.
    ''' </summary>
    Private m_outGeoTypes As List(Of GeoType)
    Private Sub InitLayCombo()
        Dim lay As New Collection
        Try
            ' The empty Collection created above is replaced by the result; if LoadLayers returns
            ' Nothing or an empty collection, the combo stays empty and no message is shown.
            lay = LayerService.LoadLayers(m_outGeoTypes)
            If Not lay Is Nothing Then
                If lay.Count > 0 Then
                    ' Collection is 1-based, so the loop runs from 1 to Count. If loading fails, the
                    ' combo keeps only the items added before the failure, and a message box shows
                    ' the error.
                    For i As Integer = 1 To lay.Count
                        Me.cmbLay.Items.Add(lay(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Geometry types passed to LoadLayers to fill cmbRefLay, the reference-layer combo.
    ''' </summary>
    Private m_refGeoTypes As List(Of GeoType)
    Private Sub InitRefLayCombo()
        Dim lay As New Collection
        Try
            ' Same steps as InitLayCombo but filling cmbRefLay; a failure only shows a message,
            ' and the form still opens.
            lay = LayerService.LoadLayers(m_refGeoTypes)
            If Not lay Is Nothing Then
                If lay.Count > 0 Then
                    For i As Integer = 1 To lay.Count
                        Me.cmbRefLay.Items.Add(lay(i))
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdInputLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdInputLayer.Click
        Try
            Dim modName As String 'nome della feature nell'eventuale modello
            Dim fitem As GeoFileItem
            Dim openDial As New ValbeLix()
            Dim sDir As String = AppGlobals.Settings.inputDialogPath
            openDial.SetPath(sDir)
            ' The dialog calls this delegate for each FileItem, so only polygon items can be
            ' picked as input.
            openDial.Filter = AddressOf FilterPolygon
            openDial.ShowDialog()
            fitem = openDial.GeoFileItem
            ' A cancelled dialog leaves GeoFileItem as Nothing, so the combo and the remembered
            ' folder stay unchanged.
            If fitem Is Nothing Then Exit Sub
            modName = fitem.FullFeatureName
            'se il path é di un modello torno indietro alla directory
            If fitem.FileType = GeoFileType.FileGDB Then
                AppGlobals.Settings.inputDialogPath = fitem.FullFileName
            Else
                ' For a shapefile such as C:\data\a.shp the next browse starts in C:\data, while a
                ' geodatabase is stored as a whole path.
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fitem.FullFileName)
            End If
            ' imposta il nome della feature
            cmbLay.Items.Add(modName)
            ' Add appends at the end, so Count - 1 is the new item; selecting it makes it the
            ' combo text. Choosing the same layer twice adds a second identical entry.
            Dim myCount As Integer = cmbLay.Items.Count - 1
            cmbLay.SelectedIndex = myCount
            InitState()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Function FilterPolygon(item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polygon)
    End Function
    ''' <summary>
    ''' Output may be a geodatabase or a shapefile whatever its geometry type.
    ''' </summary>
    Private Function FilterFinalLayer(item As FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.FileGDB) Or (item.GeoItem.FileType = GeoFileType.Shapefile)
    End Function
    Private Sub CmdResult_Click(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click
        'visualizza dialogo "salva come" per stabilire la directory 
        'e il tipo del file di output
        Try
            ' An output name is only asked for after an input layer has been entered.
            If cmbLay.Text = String.Empty Then
                Dim ris As MsgBoxResult = MsgBox(My.Resources.strCHOOSEONEINPUTLAYER, MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim modName As String
            Dim saveDial As New ValbeLix()
            Dim sDir As String = AppGlobals.Settings.outputDialogPath
            saveDial.SetPath(sDir)
            saveDial.Filter = AddressOf FilterFinalLayer
            ' Save returns Nothing when the user cancels, and then modName becomes empty.
            Dim fileItem As GeoFileItem = saveDial.Save()
            If Not fileItem Is Nothing Then
                ' In a geodatabase the result is named by its feature name; otherwise it is named
                ' by the file path.
                If fileItem.FileType = GeoFileType.FileGDB Then
                    modName = fileItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = fileItem.FullFileName
                Else
                    modName = fileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(fileItem.FullFileName)
                End If
                ' controllan il nome della feature finale
                If PathValidator.IsValidPath(modName, StringTable.Lookup(1586)) Then
                    Dim res As Boolean = LayerService.IsLayerFileValid(modName)
                    If Not res Then
                        Dim ris As MsgBoxResult = MsgBox(My.Resources.strNOTALLOWED & modName)
                        modName = String.Empty
                    End If
                End If
            Else
                modName = String.Empty
            End If
            ' Assigning txtResult.Text raises TextChanged, so InitState runs once from the handler
            ' and once more below.
            Dim inp = LayerService.BuildResultPath(modName)
            txtResult.Text = inp
            InitState()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Clearing the box on error raises TextChanged, and InitState then disables the finish
            ' button.
            txtResult.Text = String.Empty
        End Try
    End Sub
    Private Sub cmdFinish_Click(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click
        Dim outRun As New AlneRix.CYVOVOOutRun(True, My.Resources.oTestGW)
        'get feature name 
        Dim inp As String = cmbLay.Text
        Dim refLay As String = cmbRefLay.Text
        Dim result As String = txtResult.Text
        Dim msgErr As String = ""
        ' CheckLayerSelection checks the input and reference names and fills msgErr; on failure
        ' the message goes to the result dialog and the wizard closes without running the
        ' operation.
        If Not InputValidator.CheckLayerSelection(inp, msgErr, refLay) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = msgErr
            App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
            ' The result dialog opens at the wizard's top-left corner and with the same owner, so
            ' it appears where the wizard was.
            App.AppContext.MainForms.ResultDialog.Left = Left
            App.AppContext.MainForms.ResultDialog.Top = Top
            App.AppContext.MainForms.ResultDialog.Owner = Owner
            App.AppContext.MainForms.ResultDialog.ShowDialog()
            Close()
            Me.Dispose()
            Exit Sub
        End If
        Dim transferAtt As Boolean = Me.chkTransferAtt.Checked
        ' A return value of 0 counts as success, and only then is the result path saved in
        ' ResultStore; any other value clears ResultStore.ResultPath.
        Dim esito As Integer = outRun.PointIntersection(inp, refLay, result, transferAtt)
        If esito = 0 Then
            ResultStore.SaveResultPath(result)
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.strLYROK
        Else
            ResultStore.ResultPath = String.Empty
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.strLYRNOTOK
        End If
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        ' ShowDialog is modal, so the wizard closes only after the user dismisses the result
        ' dialog.
        Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClosee_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        ' Closes without running anything or changing the remembered folders.
        Me.Close()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

    End Sub
    Private Sub cmbLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.TextChanged
        ' Typing a name by hand is checked at once, just as picking one from the list.
        InitState()
    End Sub
    Private Sub txtResult_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtResult.TextChanged
        InitState()
    End Sub
    'Dò lo stato delle due combo e imposto il testo del messaggio
    'e l'abilitazione del cmdfinish
    Private Sub InitState()
        ' Checks run in a fixed order and the first failure sets the message; for example, with a
        ' valid input and an empty output, the output prompt is shown and the reference layer is
        ' not checked. Text made only of spaces counts as empty because of Trim.
        Dim inp As String = Me.cmbLay.Text
        Dim out As String = Me.txtResult.Text
        Dim ref As String = Me.cmbRefLay.Text
        'è stato scelto il layer di input
        If Trim(inp).Length = 0 Then
            Me.labMessage.Text = My.Resources.strCHOOSEONEINPUTLAYER
            Me.cmdFinish.Enabled = False
        ElseIf Not PathValidator.IsValidPath(inp, StringTable.Lookup(1586)) Then
            Me.labMessage.Text = My.Resources.strINPUTBADNAME
            Me.cmdFinish.Enabled = False
        ElseIf Trim(out).Length = 0 Then
            Me.labMessage.Text = My.Resources.strCHOOSEONEOUTPUTLAYER
            Me.cmdFinish.Enabled = False
        ElseIf Trim(cmbRefLay.Text).Length = 0 Then
            Me.labMessage.Text = My.Resources.strCHOOSEONEINPUTLAYER
            Me.cmdFinish.Enabled = False
        ElseIf Not PathValidator.IsValidPath(ref, StringTable.Lookup(1586)) Then
            Me.labMessage.Text = My.Resources.strINPUTBADNAME             'nome errato
            Me.cmdFinish.Enabled = False
        Else
            Me.labMessage.Text = ""
            Me.cmdFinish.Enabled = True
        End If

    End Sub
#Region "gestione layer di aggancio"
    ''' <summary>
    ''' Mirrors cmdInputLayer_Click but fills cmbRefLay; both buttons share inputDialogPath, so each
    ''' starts in the folder last used by either.
    ''' </summary>
    Private Sub cmdRefLayer_Click(sender As System.Object, e As System.EventArgs) Handles cmdRefLayer.Click
        Try
            Dim modName As String 'nome della feature nell'eventuale modello
            Dim fitem As GeoFileItem
            Dim openDial As New ValbeLix()
            Dim sDir As String = AppGlobals.Settings.inputDialogPath
            openDial.SetPath(sDir)
            openDial.Filter = AddressOf FilterRefPolygonOrLine
            openDial.ShowDialog()
            fitem = openDial.GeoFileItem
            If Not fitem Is Nothing Then
                modName = fitem.FullFeatureName
                'se il path é di un modello torno indietro alla directory
                If fitem.FileType = GeoFileType.FileGDB Then
                    AppGlobals.Settings.inputDialogPath = fitem.FullFileName
                Else
                    AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fitem.FullFileName)
                End If
                ' imposta il nome della feature
                cmbRefLay.Items.Add(modName)
                Dim myCount As Integer = cmbRefLay.Items.Count - 1
                cmbRefLay.SelectedIndex = myCount
                InitState()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The reference layer may be a polygon or a polyline layer.
    ''' </summary>
    Private Function FilterRefPolygonOrLine(item As FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Polygon) Or (item.GeoItem.GeoType = GeoType.Polyline)
    End Function
    Private Sub cmbRefLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged
    End Sub
    Private Sub cmbRefLay_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbRefLay.TextChanged
        ' A change to the reference layer can enable or disable the finish button.
        InitState()
    End Sub

#End Region

    Private Sub txtResult_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        'forza il sistema a considerare gestito il carattere illegale e non fa propagare l'evento standard
        'quindi accetta solo caratteri legali
        Dim tb As TextBox = CType(sender, TextBox)
        Dim cd As Char = e.KeyChar
        ' When FilterKeyChar returns True the key is marked handled and never reaches the text
        ' box, so only accepted characters are typed.
        e.Handled = NativeMethods.FilterKeyChar(tb, cd, False)
    End Sub

    Private Sub txtResult_Leave(sender As Object, e As System.EventArgs)
        ' Leaving the output box re-checks the form state.
        InitState()
    End Sub
End Class
