Imports System.IO


Public Class TravelingSalesmanWizard
    Private Const g_VelriVanAssistantCaption As String = "VelriVan Assistant"

#Region " Variables "

    ''' <summary>
    ''' The file name is appended without a separator, so DirectoryPath is expected to end with one.
    ''' </summary>
    Private m_HtmlfileName As String = App.AppContext.Workspace.Info.DirectoryPath & "travellingsalesman.html"
    Private m_objInputDestinationLayers As List(Of GeoCore.GeoType)
    Private m_objInputNetworkLayers As List(Of GeoCore.GeoType)
    Private m_objInputBarrierLayers As List(Of GeoCore.GeoType)



#End Region

#Region " Constructor & Destructor "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Aggiugo il nome del file HTML
        Dim strHtmlFile As String = "file:///" & Me.m_HtmlfileName

        ' Valorizzo la schermata html di help
        helpBrowser.Navigate(strHtmlFile)

        ' Each list is the geometry filter passed to LoadLayers when a combo is filled.
        ' riempiCombo1 uses this one for cmbOriginLay.
        m_objInputDestinationLayers = New List(Of GeoCore.GeoType)
        m_objInputDestinationLayers.Add(GeoCore.GeoType.Point)

        ' riempiCombo2 uses this list for cmbDestinationLay.
        m_objInputNetworkLayers = New List(Of GeoCore.GeoType)
        m_objInputNetworkLayers.Add(GeoCore.GeoType.Point)

        ' riempiCombo3 uses this list for cmbBarrier.
        m_objInputBarrierLayers = New List(Of GeoCore.GeoType)
        m_objInputBarrierLayers.Add(GeoCore.GeoType.Point)

        ' This clears the designer placeholder text. cmdFinish starts disabled from the designer
        ' until MessageBox passes every check.
        labMessage.Text = ""

        ' Inserimento dati in cmbOriginLay
        riempiCombo1()

        ' Inserimento dati in cmbDestinationLay
        riempiCombo2()

        ' Inserimento dati in cmbBarrier
        riempiCombo3()

    End Sub

#End Region


#Region " Main command "

    ''' <summary>
    ''' From Input Network
    ''' </summary>   
    ''' <history> 
    '''    20/10/20  Created
    ''' </history>
    Private Sub cmdInputLayer_Click(sender As Object, e As EventArgs) Handles cmdInputLayer.Click

        ' Se il nome non è stato inserito
        If txtInputNetwork.Text = String.Empty Then
            'Send message.
            Const MSG_MISSING_INPUT_NETWORK As String = "Input vector layer missing."
            ' Every layer picker requires the network to be chosen first.
            MsgBox(MSG_MISSING_INPUT_NETWORK, MsgBoxStyle.OkOnly, g_VelriVanAssistantCaption)
        Else

            Try

                Dim oEtDlg As New GeoCore.Tools.ValbeLix
                Dim strSelectedDirectory As String = App.AppGlobals.Settings.inputDialogPath
                oEtDlg.SetPath(strSelectedDirectory)
                ' Set a Custom Predicate to filter the File extension        
                oEtDlg.Filter = AddressOf FilterFunc
                Dim dlgResult As DialogResult = oEtDlg.ShowDialog
                Dim oGeoFileItem As GeoCore.GeoFileItem = oEtDlg.GeoFileItem

                ' The dialog result is not checked. A missing item is what signals a cancel, and
                ' it leaves the settings and the combo unchanged.
                If oGeoFileItem Is Nothing Then Exit Sub
                Dim strLayerName As String = oGeoFileItem.FullFeatureName

                ' For a geodatabase its own path is remembered; for other files the parent
                ' directory is remembered.
                If oGeoFileItem.FileType = GeoCore.GeoFileType.FileGdb Then
                    App.AppGlobals.Settings.inputDialogPath = oGeoFileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(oGeoFileItem.FullFileName)
                End If

                ' Add new Item in list
                cmbDestinationLay.Items.Add(strLayerName)
                ' Set new item
                Dim iIndex As Integer = cmbDestinationLay.Items.Count - 1
                ' Picking the same layer again adds a duplicate entry. Selecting the new item
                ' raises TextChanged, which already validates, so the call below repeats the
                ' check.
                cmbDestinationLay.SelectedIndex = iIndex

                MessageBox()

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Only point layers are offered by pickers that use this filter.
    ''' </summary>
    Private Function FilterFunc(oItem As GeoCore.Tools.FileItem) As Boolean

        ' Get Geometry layer
        FilterFunc = oItem.GeoItem.GeoType = GeoCore.GeoType.Point

    End Function

    ''' <summary>
    ''' Output may only be a file geodatabase or a shapefile.
    ''' </summary>
    Private Function FilterFunc2(oItem As GeoCore.Tools.FileItem) As Boolean

        ' Get Layer type
        FilterFunc2 = oItem.GeoItem.FileType = GeoCore.GeoFileType.FileGdb Or oItem.GeoItem.FileType = GeoCore.GeoFileType.Shapefile

    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try

            If txtInputNetwork.Text = String.Empty Or cmbDestinationLay.Text = String.Empty Then

                Dim resBox As MsgBoxResult = MsgBox("Input layer and points to visit are mandatory.", MsgBoxStyle.OkOnly, g_VelriVanAssistantCaption)

            Else

                Dim oEtDlg As New GeoCore.Tools.ValbeLix
                Dim strSelectedDirectory As String = App.AppGlobals.Settings.outputDialogPath
                oEtDlg.SetPath(strSelectedDirectory)
                ' Set a Custom Predicate to filter the File extension        
                oEtDlg.Filter = AddressOf FilterFunc2
                Dim oGeoFileItem As GeoCore.GeoFileItem = oEtDlg.Save
                Dim strResult As String

                If oGeoFileItem IsNot Nothing Then

                    If oGeoFileItem.FileType = GeoCore.GeoFileType.FileGdb Then
                        ' For a file geodatabase the output is the geodatabase path plus the layer
                        ' separator plus the layer name, e.g. "C:\data\trip.gdb" and "route" give
                        ' "C:\data\trip.gdb\route".
                        strResult = oGeoFileItem.FullFileName & App.AppGlobals.LayerSign & oGeoFileItem.LayerName
                        ' A geodatabase is a folder, so the geodatabase path itself is remembered
                        ' as the next start location.
                        App.AppGlobals.Settings.outputDialogPath = oGeoFileItem.FullFileName
                    Else
                        strResult = oGeoFileItem.FullFileName
                        App.AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(oGeoFileItem.FullFileName)
                    End If

                    ' The layer check runs only for a path that passes validation. A rejected
                    ' layer resets the result to empty.
                    If App.PathValidator.IsValidPath(strResult, "") Then
                        Dim isCorrect As Boolean = App.LayerService.IsLayerFileValid(strResult)
                        If Not isCorrect Then
                            Dim sMsg As String = "Not a correct shapefile: " & strResult
                            MsgBox(sMsg)
                            strResult = String.Empty
                        End If

                    End If

                Else
                    ' A cancelled dialog also clears the result.
                    strResult = String.Empty
                End If

                Dim strNewname As String = App.LayerService.BuildResultPath(strResult)
                ' txtResult is always overwritten here, even after a cancel or a rejected layer.
                ' The box is disabled, so this handler is its only writer.
                txtResult.Text = strNewname
                ' txtResult has no TextChanged handler, so validation must be re-run explicitly.
                MessageBox()

            End If

        Catch ex As Exception
            Dim resBox As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try


    End Sub

    ''' <summary>
    ''' ESEGUE LA CHIAMATA AL PROGRAMMA TravelingSalesman
    ''' </summary>   
    ''' <history> 
    '''    20/10/20  Created
    ''' </history>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        ' - - - - - - - - - - - - - - - -
        ' INIZIALIZZAZIONE COMMAND       |
        ' - - - - - - - - - - - - - - - -
        Dim run As New AlneRix.CYVOVOOutRun(True, "ETTravellingSalesman")

        ' - - - - - - - - - - - - - - - -
        ' INIZIALIZZAZIONE VARIABILI     |
        ' - - - - - - - - - - - - - - - -    
        Dim origLayer As String = cmbOriginLay.Text
        Dim destinationLayer As String = cmbDestinationLay.Text
        Dim inputNetwork As String = txtInputNetwork.Text

        Dim output As String = txtResult.Text
        Dim tolerance As Double
        ' A non-numeric tolerance leaves the value at 0. MessageBox keeps cmdFinish disabled in
        ' that case, so in practice the text has already parsed. CDbl reads it in the current
        ' culture.
        If IsNumeric(Trim(txtTolerance.Text)) Then tolerance = CDbl(Trim(txtTolerance.Text))


        ' Either opStraight or opDetail is checked, so False here means opDetail.
        Dim bStraightLine As Boolean = opStraight.Checked
        Dim bReturn As Boolean = chkReturn.Checked


        ' - - - - - - - - - - - - - - - -
        ' CHIAMATA COMMAND               |
        ' - - - - - - - - - - - - - - - -
        Dim intResult As Integer
        ' Call the command
        intResult = run.TravelingSalesman(inputNetwork,
                                      origLayer,
                                      destinationLayer,
                                      output,
                                      tolerance,
                                      cmbBarrier.Text,
                                      cmbBarrierDirection.Text,
                                      bStraightLine,
                                      bReturn)

        ' Zero means success and any other code counts as a failure. On failure the shared result
        ' path is cleared.
        If intResult = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Process correctly run."
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "An error in the process occurred, check the following notes."
        End If

        ' Left and Top only take effect with a Manual start position, so the result dialog opens
        ' exactly over the wizard.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        ' The owner is the wizard's own owner, not the wizard, because the wizard closes right
        ' after the dialog.
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        ' ShowDialog blocks, so the wizard closes only after the result dialog is dismissed.
        Dim dlgResult As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        Me.Close()
        Me.Dispose()

    End Sub


    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

#End Region

#Region " Combo Box Handling "

    ''' <summary>
    ''' Typing an origin or site layer name re-runs validation on every change.
    ''' </summary>
    Private Sub cmbDestinationLay_TextChanged(sender As Object, e As EventArgs) Handles cmbDestinationLay.TextChanged, cmbOriginLay.TextChanged
        MessageBox()
    End Sub

    Private Sub cmbDestinationLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDestinationLay.SelectedIndexChanged

    End Sub

#End Region

#Region " Textbox handling "

    ''' <summary>
    ''' FilterKeyChar returns True for a character to reject. Setting Handled then drops that key
    ''' before it reaches the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim Txt As TextBox
        Dim ch As Char

        'Restituisce un riferimento alla TextBox chiamante, 
        'forzando il tipo dell’evento di input
        Txt = CType(sender, TextBox)
        'Mette in ch il valore di carattere ricevuto
        ch = e.KeyChar

        'Controlla i caratteri immessi e setto a true,
        'il valore dellʼattributo Handles in caso di errore 
        e.Handled = App.NativeMethods.FilterKeyChar(Txt, ch, False)

    End Sub


    ''' <summary>
    ''' TEXT CHANGED
    ''' </summary>   
    ''' <history> 
    '''    28/05/2020  Created
    ''' </history>
    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        ' Clearing the network path here also disables cmdFinish.
        MessageBox()
    End Sub

    ''' <summary>
    ''' MESSAGGIO DI ERRORE
    ''' </summary>   
    ''' <history> 
    '''    28/05/2020  Created
    ''' </history>
    Private Sub MessageBox()

        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = "Insert an input vector line layer."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        Dim strName As String = cmbOriginLay.Text
        If Trim(strName).Length = 0 Then
            labMessage.Text = "Insert an origin layer."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        If Not App.PathValidator.IsValidPath(strName, "") Then
            labMessage.Text = "Layer not mapped."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        Dim strNameDest As String = cmbDestinationLay.Text

        If Trim(strNameDest).Length = 0 Then
            labMessage.Text = "Insert a layer with points to visit."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        If Not App.PathValidator.IsValidPath(strNameDest, "") Then
            labMessage.Text = "Layer not mapped."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        If Trim(txtResult.Text).Length = 0 Then
            labMessage.Text = "Insert an output layer."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        If Not IsNumeric(Trim(txtTolerance.Text)) Then
            labMessage.Text = "Insert a numeric value as tolerance."
            cmdFinish.Enabled = False

            Exit Sub

        End If

        ' Controllo use barrier
        If cmbBarrier.Text <> "" Then

            ' The barrier layer is optional. An empty barrier is accepted, and only a non-empty
            ' one must resolve to a valid path.
            If Not App.PathValidator.IsValidPath(cmbBarrier.Text, "") Then
                labMessage.Text = "Layer not mapped."
                cmdFinish.Enabled = False

                Exit Sub

            End If

        End If

        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

#End Region

#Region "Auxiliary Function"

    Private Sub riempiCombo1()

        ' Array dei layer geo trovati
        Dim mArray As New Collection

        ' Errors are shown in a message box, and the form still opens with an empty or partly
        ' filled list.
        Try

            ' Ricerco una lista di Layer geo
            mArray = App.LayerService.LoadLayers(m_objInputDestinationLayers)

            ' Se la lista è nulla esco
            If mArray Is Nothing Then Exit Sub

            ' An empty collection adds nothing.
            Select Case mArray.Count
                Case Is > 0

                    ' Start the layer array
                    Dim layerCount As Integer = mArray.Count
                    ' Collection is 1-based, hence 1 To Count.
                    For i As Integer = 1 To layerCount

                        Me.cmbOriginLay.Items.Add(mArray(i))

                    Next

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub riempiCombo2()

        ' Array dei layer geo trovati
        Dim mArray As New Collection

        Try

            ' Ricerco una lista di Layer geo
            mArray = App.LayerService.LoadLayers(m_objInputNetworkLayers)

            ' Se la lista è nulla esco
            If mArray Is Nothing Then Exit Sub

            Select Case mArray.Count
                Case Is > 0

                    ' Start the layer array
                    Dim layerCount As Integer = mArray.Count
                    ' Collection is 1-based, hence 1 To Count.
                    For i As Integer = 1 To layerCount

                        Me.cmbDestinationLay.Items.Add(mArray(i))

                    Next

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub riempiCombo3()

        ' Array dei layer geo trovati
        Dim mArray As New Collection

        Try

            ' Ricerco una lista di Layer geo
            mArray = App.LayerService.LoadLayers(m_objInputBarrierLayers)

            ' Se la lista è nulla esco
            If mArray Is Nothing Then Exit Sub

            Select Case mArray.Count
                Case Is > 0

                    ' Start the layer array
                    Dim layerCount As Integer = mArray.Count
                    ' Collection is 1-based, hence 1 To Count.
                    For i As Integer = 1 To layerCount

                        Me.cmbBarrier.Items.Add(mArray(i))

                    Next

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

#End Region

#Region " Input Network "

    ''' <summary>
    ''' FROM INPUT NETWORK
    ''' </summary>   
    ''' <history> 
    '''    30/04/2020  Created
    ''' </history>
    Private Sub cmdInputNetwork_Click(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click

        Try

            Dim strSelectedFile As String
            Dim strSelectedDirectory As String = App.AppGlobals.Settings.inputDialogPath

            ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
            ' Carico la shape con le geometrie da sorvegliare        
            ' - - - - - - - - - - - - - - - - - - - - - - - - - - - -    
            Dim odlg As New OpenFileDialog With {
            .Filter = "Network (*.mdb)|*.mdb",
            .DefaultExt = "mdb",
            .CheckPathExists = True,
            .CheckFileExists = True,
            .InitialDirectory = strSelectedDirectory,
            .FilterIndex = 0,
            .Title = "Select a Line Layer"
            }

            If odlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Verifico se è stato selezionato un file 
                strSelectedFile = odlg.FileName
                ' The start directory is remembered only when the user confirms.
                App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(odlg.FileName)

            Else
                ' Cancelling clears any previously chosen network. Through TextChanged this also
                ' disables cmdFinish.
                strSelectedFile = String.Empty
            End If

            ' Setto il path del file in input nella textbox visibile
            txtInputNetwork.Text = strSelectedFile

        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try

    End Sub

#End Region

    Private Sub txtTolerance_TextChanged(sender As Object, e As EventArgs) Handles txtTolerance.TextChanged

        ' Each edit re-validates the tolerance.
        MessageBox()

    End Sub

    Private Sub cmdOriginLayer_Click(sender As Object, e As EventArgs) Handles cmdOriginLayer.Click

        ' Se il nome non è stato inserito
        If txtInputNetwork.Text = String.Empty Then
            'Send message.
            Const MSG_MISSING_INPUT_NETWORK As String = "Input vector layer missing."
            ' The origin picker also requires the network first.
            Dim resBox As MsgBoxResult = MsgBox(MSG_MISSING_INPUT_NETWORK, MsgBoxStyle.OkOnly, g_VelriVanAssistantCaption)
        Else

            Try

                Dim oEtDlg As New GeoCore.Tools.ValbeLix
                Dim strSelectedDirectory As String = App.AppGlobals.Settings.inputDialogPath
                oEtDlg.SetPath(strSelectedDirectory)
                ' Set a Custom Predicate to filter the File extension        
                oEtDlg.Filter = AddressOf FilterFunc
                Dim dlgResult As DialogResult = oEtDlg.ShowDialog
                Dim oGeoFileItem As GeoCore.GeoFileItem = oEtDlg.GeoFileItem

                If oGeoFileItem Is Nothing Then Exit Sub
                Dim strLayerName As String = oGeoFileItem.FullFeatureName

                If oGeoFileItem.FileType = GeoCore.GeoFileType.FileGdb Then
                    App.AppGlobals.Settings.inputDialogPath = oGeoFileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(oGeoFileItem.FullFileName)
                End If

                ' Add new Item in list
                cmbOriginLay.Items.Add(strLayerName)
                ' Set new item
                Dim iIndex As Integer = cmbOriginLay.Items.Count - 1
                cmbOriginLay.SelectedIndex = iIndex

                ' The explicit call repeats the validation already raised by SelectedIndex,
                ' matching the other pickers.
                MessageBox()

            Catch ex As Exception
                Dim resBox As MsgBoxResult = MsgBox(ex.Message)
            End Try

        End If

    End Sub

    Private Sub cmdSelectBarrier_Click(sender As Object, e As EventArgs) Handles cmdSelectBarrier.Click

        ' Se il nome non è stato inserito
        If txtInputNetwork.Text = String.Empty Then
            'Send message.
            Const MSG_MISSING_INPUT_NETWORK As String = "Input vector layer missing."
            Dim resBox As MsgBoxResult = MsgBox(MSG_MISSING_INPUT_NETWORK, MsgBoxStyle.OkOnly, g_VelriVanAssistantCaption)
        Else

            Try

                Dim oEtDlg As New GeoCore.Tools.ValbeLix
                Dim strSelectedDirectory As String = App.AppGlobals.Settings.inputDialogPath
                oEtDlg.SetPath(strSelectedDirectory)
                ' Set a Custom Predicate to filter the File extension        
                oEtDlg.Filter = AddressOf FilterFunc
                Dim dlgResult As DialogResult = oEtDlg.ShowDialog
                Dim oGeoFileItem As GeoCore.GeoFileItem = oEtDlg.GeoFileItem

                If oGeoFileItem Is Nothing Then Exit Sub
                Dim strLayerName As String = oGeoFileItem.FullFeatureName

                If oGeoFileItem.FileType = GeoCore.GeoFileType.FileGdb Then
                    App.AppGlobals.Settings.inputDialogPath = oGeoFileItem.FullFileName
                Else
                    App.AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(oGeoFileItem.FullFileName)
                End If

                ' Add new Item in list
                cmbBarrier.Items.Add(strLayerName)
                ' Set new item
                Dim iIndex As Integer = cmbBarrier.Items.Count - 1
                ' Setting SelectedIndex changes Text and raises cmbBarrier_TextChanged, which
                ' already refills cmbBarrierDirection. The call below repeats that fill.
                cmbBarrier.SelectedIndex = iIndex

                ' - - - - - - - - - - - - - - - - -
                ' Read fields in selected layer    |
                ' - - - - - - - - - - - - - - - - -
                App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, "integer")

                ' cmbBarrier_TextChanged already validated; the call repeats it, matching the other
                ' pickers.
                MessageBox()

            Catch ex As Exception
                Dim resBox As MsgBoxResult = MsgBox(ex.Message)
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Every barrier text change, typed or picked, refills the direction choices with the integer
    ''' fields of the named layer. The choices therefore always match the current barrier. This
    ''' handler then re-runs validation.
    ''' </summary>
    Private Sub cmbBarrier_TextChanged(sender As Object, e As EventArgs) Handles cmbBarrier.TextChanged

        App.ComboBoxHelper.FillDirectionsField(cmbBarrierDirection, cmbBarrier.Text, "integer")
        MessageBox()

    End Sub


End Class
