Imports AlneRix
Imports App
Imports GeoCore

''' <summary>
''' Wizard form for the clip task. Finish stays disabled until SetButtons passes every check, so
''' cmdFinish_Click may assume an input, a reference and an output layer are filled in.
''' </summary>
Public Class ClipWizard
    
#Region " Private fields "

    '   La cartella di lavoro
    Private m_workDir As String

    '   I tipi geometrici ammissibili
    Private m_typeList As List(Of GeoType)
    ''' <summary>
    ''' The reference (clip) layer list takes polygons only, while the input list also takes lines,
    ''' rectangles and circles.
    ''' </summary>
    Private m_refTypeList As List(Of GeoType)

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()

        '   La cartella da cui caricare l'help in linea
        Me.m_workDir = AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)

        '   This call is required by the designer.
        InitializeComponent()

        '   Add any initialization after the InitializeComponent() call.
        Dim url As String = StringTable.Lookup(26263) & Me.m_workDir & "\clip.htm"
        Me.helpBrowser.Navigate(url)

        '   I tipi geometrici ammissibili
        Me.m_typeList = New List(Of GeoType)
        m_typeList.Add(GeoType.Polyline)
        m_typeList.Add(GeoType.Polygon)
        m_typeList.Add(GeoType.Polygon)
        m_typeList.Add(GeoType.Polygon)

        Me.m_refTypeList = New List(Of GeoType)
        m_refTypeList.Add(GeoType.Polygon)

        '   Inizializzo
        labMessage.Text = ""

        '   Popolo le combo
        Me.FillInputCombo()
        ' Filling runs after InitializeComponent because the combos only exist from that call on.
        ' Nothing is selected here, so Finish starts disabled.
        Me.FillRefCombo()

    End Sub

#End Region

#Region " Controls "

    Private Sub FillInputCombo()
        Dim mngLay As New Collection
        Try
            '   Popolo la collezione con gli strati
            mngLay = LayerService.LoadLayers(m_typeList)
            If Not mngLay Is Nothing Then
                If mngLay.Count > 0 Then
                    ' The VB Collection is 1-based, so the loop runs from 1 to Count. An empty or
                    ' Nothing result leaves the combo empty.
                    For idx As Integer = 1 To mngLay.Count
                        Me.cmbLay.Items.Add(mngLay(idx))
                    Next
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub FillRefCombo()
        Dim mngRefLay As New Collection
        Try
            '   Popolo la collezione con gli strati
            mngRefLay = LayerService.LoadLayers(m_refTypeList)
            If Not mngRefLay Is Nothing Then
                If mngRefLay.Count > 0 Then
                    For idx As Integer = 1 To mngRefLay.Count
                        Me.cmbRefLay.Items.Add(mngRefLay(idx))
                    Next
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdInputLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInputLayer.Click

        Try

            '   Uso una options dialog
            Dim dlg As New GeoCore.Tools.ValbeLix
            Dim dirPath As String = AppGlobals.Settings.inputDialogPath

            '   Setto il path da visualizzare sul dialogo
            dlg.SetPath(dirPath)

            '   Filtro sui tipi di file
            dlg.Filter = Function(x As GeoCore.Tools.FileItem) x.GeoItem.GeoType = GeoCore.GeoType.Polyline Or x.GeoItem.GeoType = GeoCore.GeoType.Polygon Or x.GeoItem.GeoType = GeoCore.GeoType.Polygon Or x.GeoItem.GeoType = GeoCore.GeoType.Polygon

            '   Visualizzo il dialogo
            Dim res As DialogResult = dlg.ShowDialog
            Dim geoFileItem As GeoCore.GeoFileItem = dlg.GeoFileItem

            '   Interrogo la variabile per verificare l'opzione scelta dall'utente
            If geoFileItem Is Nothing Then Exit Sub

            Dim layName As String = geoFileItem.FullFeatureName

            '   Salvo il path
            If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                ' For an ETFiledb5 container the container file itself is remembered, so the next
                ' dialog reopens inside it. For other types only the folder is kept.
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            '   Aggiungo il file alla combo e lo seleziono
            Me.cmbLay.Items.Add(layName)
            ' The new name is always appended, so it sits at the last index. Selecting it also
            ' changes Text; the explicit SetButtons call still refreshes the state when the text
            ' stays the same.
            Dim idx = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = idx

            '   Eseguo i controlli
            Call SetButtons()

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResult.Click

        Try

            ' Verifico che sia già stato selezionato l'input layer
            If Me.cmbLay.Text = String.Empty Then
                ' The output is chosen only after an input, so the input layer is never empty when
                ' the output is picked.
                Dim resMss As MsgBoxResult = MsgBox("Input Layer not selected." & Chr(13) & Chr(10) & "Please select it first.", MsgBoxStyle.OkOnly, "Set Clip Output Layer")
                Exit Sub
            End If

            '   Uso una options dialog
            Dim dlg As New GeoCore.Tools.ValbeLix

            '   Setto il path da visualizzare sul dialogo
            Dim dirPath As String = AppGlobals.Settings.outputDialogPath
            dlg.SetPath(dirPath)

            '   Filtro sui tipi di file
            dlg.Filter = Function(x As GeoCore.Tools.FileItem) x.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or x.GeoItem.FileType = GeoCore.GeoFileType.Shapefile

            '   Visualizzo il dialogo
            Dim geoFileItem As GeoCore.GeoFileItem = dlg.Save()

            Dim path As String
            Dim f As Boolean

            If Not geoFileItem Is Nothing Then
                
                '   Salvo il path e mi occupo del layer
                If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                    ' Inside an ETFiledb5 container the output is the feature name, not the file
                    ' name. For other types it is the file path.
                    path = geoFileItem.FullFeatureName
                    AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    path = geoFileItem.FullFileName
                    AppGlobals.Settings.outputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                ' The existence check runs only when the path passes IsValidPath. A cancelled
                ' dialog or a missing file leaves the path empty before it reaches
                ' BuildResultPath.
                f = PathValidator.IsValidPath(path, StringTable.Lookup(1586))
                If f = True Then
                    '   Verifico che il file esista
                    Dim ex As Boolean = LayerService.IsLayerFileValid(path)
                    If Not ex Then
                        Dim resMss As MsgBoxResult = MsgBox("Di file non esistente o cartella diversa dall'ETContainer" & path)
                        path = String.Empty
                    End If
                End If
            Else
                path = String.Empty
            End If

            '   Riscrivo il nuovo value
            Dim resultName As String = LayerService.BuildResultPath(path)
            Me.txtResult.Text = resultName

            '   Eseguo i controlli
            Call SetButtons()

        Catch ex As System.Exception
            MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try

    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        '   Parametri
        Dim CYVOVO As New AlneRix.CYVOVOOutRun(True, "Clip Wizard")
        Dim inputLayer As String = Me.cmbLay.Text
        Dim referenceLayer As String = Me.cmbRefLay.Text
        Dim resultLayer As String = Me.txtResult.Text
        Dim forceSR As Boolean = Me.chkForce.Checked

        '   Esamino i sistemi di riferimento di input e output
        Dim lr As String = String.Empty
        ' A False result means the reference systems of the two layers differ.
        Dim check As Boolean = InputValidator.CheckLayerSelection(inputLayer, lr, referenceLayer)

        ' With the box checked and the reference systems different, the user gets a warning and
        ' the clip still runs, but without forcing the reference system. With the box unchecked,
        ' the check result is ignored.
        If forceSR = True Then
            If Not check Then
                '   Avviso
                Dim m1 As String = "The Reference System of the Reference Layer is different from the Input Layer."
                Dim m2 As String = "Clip Wizard"
                MessageService.AddWarning(m1, m2, False)
                forceSR = False
            End If
        End If

        ' A result of 0 means success. Only then is the result path saved to the history; any
        ' other value clears ResultPath.
        Dim res As Integer = CYVOVO.ClipSingle(inputLayer, referenceLayer, resultLayer, forceSR)

        '   Output dependent code
        If res = 0 Then

            '   Aggiorno la history
            ResultStore.SaveResultPath(resultLayer)

            '   Trovato
            AppContext.MainForms.ResultDialog.labRes.Text = "Task successfully completed"
        Else

            '   Missed or leaving
            ResultStore.ResultPath = ""
            AppContext.MainForms.ResultDialog.labRes.Text = "The operation did not complete because of an unforeseen bug"
        End If

        '   Lancio la message form
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    End Sub

    Private Sub cmbLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.TextChanged
        '   Eseguo i controlli
        Call SetButtons()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResult.TextChanged
        '   Eseguo i controlli
        Call SetButtons()
    End Sub

    ''' <summary>
    ''' Checks run in this order: input present and open, output present, reference present and
    ''' open. Only the first failure is shown, and Finish is enabled only when all of them pass. The
    ''' output is checked for presence only, and the reference-system box is not checked here.
    ''' </summary>
    Private Sub SetButtons()
        Dim value As String
        value = Me.cmbLay.Text

        '   Eseguo i controlli
        '   Esistenza
        If Trim(value).Length = 0 Then
            '   Disattivo i pulsanti
            Me.labMessage.Text = "Input layer not selected."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        '   File already open
        If PathValidator.IsValidPath(value, StringTable.Lookup(1586)) = False Then
            '   Disattivo i pulsanti
            Me.labMessage.Text = "Input layer is not open."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If


        value = Me.txtResult.Text

        '   Esistenza
        If Trim(value).Length = 0 Then
            '   Disattivo i pulsanti
            Me.labMessage.Text = "Output layer not provided."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        '   Ref layer
        value = Me.cmbRefLay.Text

        '   Esistenza
        If Trim(cmbRefLay.Text).Length = 0 Then
            '   Disattivo i pulsanti
            Me.labMessage.Text = "Reference layer not selected."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        '   File already open
        If PathValidator.IsValidPath(value, StringTable.Lookup(1586)) = False Then
            '   Disattivo i pulsanti
            Me.labMessage.Text = "Reference layer is not open."
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If


        '   Svuoto e attivo i pulsanti
        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True

    End Sub

    Private Sub cmdRefLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefLayer.Click
        Try

            '   Uso una options dialog
            Dim dlg As New GeoCore.Tools.ValbeLix
            ' Browsing for the reference layer reads and writes the same remembered folder as the
            ' input browser, so the two dialogs share one starting location.
            Dim dirPath As String = AppGlobals.Settings.inputDialogPath
            dlg.SetPath(dirPath)

            '   Filtro sui tipi di file
            dlg.Filter = Function(x As GeoCore.Tools.FileItem) x.GeoItem.GeoType = GeoCore.GeoType.Polygon

            '   Visualizzo il dialogo
            Dim res As DialogResult = dlg.ShowDialog
            Dim geoFileItem As GeoCore.GeoFileItem = dlg.GeoFileItem

            '   Interrogo la variabile per verificare l'opzione scelta dall'utente
            If geoFileItem Is Nothing Then Exit Sub

            Dim layName As String = geoFileItem.FullFeatureName

            If geoFileItem.FileType = GeoCore.GeoFileType.FileGDB Then
                '   Salvo il path
                AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                '   Salvo il path
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            '   Aggiungo il file alla combo e lo seleziono
            Me.cmbRefLay.Items.Add(layName)
            Dim idx = Me.cmbRefLay.Items.Count - 1
            Me.cmbRefLay.SelectedIndex = idx

            '   Eseguo i controlli
            Call SetButtons()

        Catch ex As System.Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmbRefLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.SelectedIndexChanged

    End Sub

    Private Sub cmbRefLay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRefLay.TextChanged
        '   Eseguo i controlli
        Call SetButtons()
    End Sub

#End Region

End Class
