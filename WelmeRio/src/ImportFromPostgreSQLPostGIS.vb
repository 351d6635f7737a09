' Drives a wizard form that imports layers from a saved PostGIS connection into a folder. The user
' picks a stored connection, which shows its server and database, then connects to list its
' layers. Next the user selects layers and a destination folder, and Finish passes all of this to
' the import engine. The credentials from the last successful connect are kept in fields for that
' final call. After every change of selection or folder, updateZonesName re-checks connection,
' layers and folder in that order, and enables Finish only when all three are set.
Imports System.IO
Imports WelmeRio.ETUT
Public Class ImportFromPostgreSQLPostGIS
    ''' <summary>
    ''' Built once from the workspace directory; the constructor appends the page name and the file
    ''' scheme to it to form the help page URL.
    ''' </summary>
    Private pageReportPath As String = App.AppContext.Workspace.Info.DirectoryPath & CONST_SUBPATH_DOC_HELP
    ''' <summary>
    ''' Filled with Vector and Table in the constructor.
    ''' </summary>
    Private torvaRiaTypes As List(Of GeoCore.GeoType)
    ''' <summary>
    ''' Id-to-name map from the last connect that returned at least one layer; cmdConnect resets it
    ''' to Nothing before each attempt.
    ''' </summary>
    Private layerList As Dictionary(Of Integer, String)

    ''' <summary>
    ''' Credentials and extra option copied from the connection store by a successful connect and
    ''' passed unchanged to ImportPostGISLayers.
    ''' </summary>
    Private userSel As String
    Private passwordSel As String
    ''' <summary>
    ''' The whole stored server-and-database string of the connected entry, kept only when layers
    ''' were found.
    ''' </summary>
    Private serverEndPointStr As String
    Private extraSel As String


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim url As String = CONST_HTTP_HEADER & pageReportPath & CONST_REPORTING_POSTGIS_CONVERSION
        helpBrowser.Navigate(url)

        torvaRiaTypes = New List(Of GeoCore.GeoType)
        torvaRiaTypes.Add(GeoCore.GeoType.Vector)
        torvaRiaTypes.Add(GeoCore.GeoType.Table)
        ' Llena las conexiones
        labMessage.Text = ""
        ' Runs last so that updateZonesName inside it sees the cleared message and the filled
        ' combo box.
        RefreshConnections()
    End Sub

    Friend Sub RefreshConnections()


        cmbConnections.Items.Clear()
        labEndPoint.Text = "--"
        clearLayerList()

        ' The Count check is inside the Try, so a Nothing list is caught silently; the Finally
        ' still refreshes the Finish state.
        Dim connectionItems As List(Of String) = App.ConnectionStore.GetConnectionList(CONST_STR_SUBKEY_POSTGIS)
        Try
            If connectionItems.Count > 0 Then

                For Each itemStr As String In connectionItems
                    cmbConnections.Items.Add(itemStr)
                Next
            End If
        Catch ex As Exception
        Finally
            updateZonesName()
        End Try

    End Sub

#Region "Filters"
    Private Function RasterLayerByPassFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Keeps only vector and table items.
        Return item.GeoItem.GeoType = GeoCore.GeoType.Vector Or item.GeoItem.GeoType = GeoCore.GeoType.Table
    End Function
    Private Function formatdbfilereportByPassFilter(ByVal item As GeoCore.Tools.FileItem) As Boolean
        ' Used as the destination dialog's filter, letting only CSV and Shapefile items through.
        Return item.GeoItem.FileType = GeoCore.GeoFileType.CSV Or item.GeoItem.FileType = GeoCore.GeoFileType.Shapefile
    End Function

#End Region

#Region "Botones"
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try


            ' With nothing selected, the user is stopped here before any folder dialog opens.
            If listLay.SelectedItems.Count = 0 Then
                Dim a As MsgBoxResult = MsgBox("No ha seleccionado ninguna capa(s) a importar", MsgBoxStyle.OkOnly, strExclamation)
                Exit Sub
            End If

            Dim filedbDir As String
            Dim dirExists As Boolean
            Dim etDialog = New GeoCore.Tools.ValbeLix
            Dim initialPath As String = App.AppGlobals.Settings.outputDialogPath
            etDialog.SetPath(initialPath)
            etDialog.Text = "Especificar carpeta de destino"
            etDialog.Filter = AddressOf formatdbfilereportByPassFilter
            Dim item As GeoCore.GeoFileItem = etDialog.SaveToWorkplace()


            If item IsNot Nothing Then
                filedbDir = item.FullFileName
                ' The chosen item's parent folder becomes the next starting path, even when the
                ' check below rejects the item.
                App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(item.FullFileName)
                ' The item's full path must itself be an existing directory; otherwise the box is
                ' cleared, which disables Finish.
                dirExists = Directory.Exists(filedbDir)
                If Not dirExists Then
                    Dim a As MsgBoxResult = MsgBox("La carpeta " & filedbDir)
                    txtResult.Text = String.Empty
                    Exit Sub
                End If
            Else
                ' A cancelled dialog leaves an empty destination, so Finish stays disabled.
                filedbDir = String.Empty
            End If
            ' Setting the text also raises TextChanged, which runs the same validation.
            txtResult.Text = Trim$(filedbDir)
            updateZonesName()
        Catch ex As Exception
            Dim a As MsgBoxResult = MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim etPostgis As New AlneRix.CYVOVOOutRun(True, strComplete)



        Dim destFolder As String = txtResult.Text

        Dim layerConnStr As String = labEndPoint.Text
        Dim DatabaseStr As String = labDatabase.Text

        Dim layersNames As String = String.Empty
        ' Joins the selected names, each followed by the separator. Selecting items 0 and 2 of
        ' "a","b","c" gives "a" & sep & "c" & sep, trailing separator included.
        For x As Integer = 0 To listLay.Items.Count - 1
            If listLay.SelectedIndices.Contains(x) Then
                layersNames &= listLay.Items(x).ToString & CONST_ARRAY_SEPARATOR
            End If
        Next

        Dim numLayersDone As Integer

        ' Server and database come from the labels set on selection. Credentials come from the
        ' fields set by cmdConnect. These match because Finish needs selected layers, and the
        ' layer list is cleared whenever the connection changes.
        numLayersDone = etPostgis.ImportPostGISLayers(layerConnStr, DatabaseStr, layersNames, destFolder, extraSel, userSel, passwordSel)
        ' Zero is the engine's success; any other value (an output that exists already, for one) is
        ' reported as the layers already having been imported.
        If numLayersDone = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Capas importadas exitosamente"
        Else
            ' A nonzero result clears the stored result path so no output is offered.
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Las capas seleccionadas ya han sido importadas"
        End If

        ' The shared result dialog opens at this form's position and owner, and this form is
        ' closed and disposed only after the dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner

        Dim res As DialogResult



        res = App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()

        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        updateZonesName()
    End Sub

    ''' <summary>
    ''' Checks in a fixed order and stops at the first failure: no connection, then no layer
    ''' selected (both show the same message), then a blank folder. Only when all pass is the
    ''' message cleared and Finish enabled.
    ''' </summary>
    Private Sub updateZonesName()

        If cmbConnections.SelectedIndex < 0 Then

            labMessage.Text = strRunning_error_source
            cmdFinish.Enabled = False
            Exit Sub
        Else
            If listLay.SelectedItems.Count < 1 Then

                labMessage.Text = strRunning_error_source
                cmdFinish.Enabled = False
                Exit Sub
            End If
        End If


        Dim dir As String = txtResult.Text


        ' Whitespace-only paths count as missing.
        If Trim(dir).Length = 0 Then
            labMessage.Text = "Falta definir la carpeta de destino"
            cmdFinish.Enabled = False
            Exit Sub
        End If


        labMessage.Text = ""
        cmdFinish.Enabled = True
    End Sub


#End Region

    Private Sub cmdAddConnection_Click(sender As Object, e As EventArgs) Handles cmdAddConnection.Click
        ' The add dialog is opened for the PostGIS store with its database and port fields shown.
        Dim addForm As New frmETAddConnection(CONST_STR_SUBKEY_POSTGIS)
        If addForm IsNot Nothing And Not addForm.IsDisposed Then
            addForm.labDatabase.Visible = True
            addForm.labPort.Visible = True
            addForm.txtDatabase.Visible = True
            addForm.txtPort.Visible = True
            addForm.labServer.Text = strDbLocation
            addForm.StartPosition = FormStartPosition.Manual
            addForm.Left = Me.Left
            addForm.Top = Me.Top
            addForm.cmdAddConnection.Text = "Nueva conexión"
            Dim res As DialogResult
            res = addForm.ShowDialog()
            addForm.Dispose()
        End If
        ' Reloads whether or not a connection was added, which also clears the layer list.
        RefreshConnections()
    End Sub

    Private Sub cmbConnections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbConnections.SelectedIndexChanged
        Try
            ' Layers from a previous connection are dropped as soon as the selection changes, so
            ' Finish cannot act on a stale list.
            clearLayerList()

            If cmbConnections.SelectedIndex >= 0 Then
                Dim itemStr As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString

                Dim userStr As String = String.Empty
                Dim passwordStr As String = String.Empty

                Dim registryStr As String = String.Empty


                ' Only the endpoint string is used here; the credentials read into the locals are
                ' discarded.
                registryStr = App.ConnectionStore.GetConnection(CONST_STR_SUBKEY_POSTGIS, itemStr, userStr, passwordStr, String.Empty)

                ' The stored string holds server then database around the separator. Without a
                ' separator, index 1 throws and the Catch shows the message.
                labEndPoint.Text = Split(registryStr, CONST_ARRAY_SEPARATOR)(0)
                labDatabase.Text = Split(registryStr, CONST_ARRAY_SEPARATOR)(1)


            End If

            updateZonesName()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdDeleteConnection_Click(sender As Object, e As EventArgs) Handles cmdDeleteConnection.Click
        Try
            If cmbConnections.SelectedIndex >= 0 Then

                Dim itemStr As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                ' The list is reloaded whatever DeleteConnection returns.
                Dim responseConfirm As Boolean = App.ConnectionStore.DeleteConnection(CONST_STR_SUBKEY_POSTGIS, itemStr)
                RefreshConnections()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Editar conexion
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdEditConnection_Click(sender As Object, e As EventArgs) Handles cmdEditConnection.Click
        Try
            If cmbConnections.SelectedIndex >= 0 Then

                Dim itemStr As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                'Search in register
                Dim userStr As String = String.Empty
                Dim passwordStr As String = String.Empty

                Dim registryStr As String = String.Empty

                ' Read first so the edit form can be prefilled with the stored values.
                registryStr = App.ConnectionStore.GetConnection(CONST_STR_SUBKEY_POSTGIS, itemStr, userStr, passwordStr, String.Empty)

                ' Passing the current name opens the form on that existing entry.
                Dim editForm As New frmETAddConnection(CONST_STR_SUBKEY_POSTGIS, itemStr)
                If editForm IsNot Nothing And Not editForm.IsDisposed Then
                    editForm.labDatabase.Visible = True
                    editForm.labPort.Visible = True
                    editForm.txtDatabase.Visible = True
                    editForm.txtPort.Visible = True
                    editForm.StartPosition = FormStartPosition.Manual
                    editForm.Left = Me.Left
                    editForm.Top = Me.Top
                    editForm.txtConnectionName.Text = itemStr
                    ' The unsplit server-and-database string goes into the endpoint box.
                    editForm.txtEndPoint.Text = registryStr
                    editForm.txtUser.Text = userStr
                    ' The stored password is not shown, so the user must enter it again.
                    editForm.txtPassword.Text = ""
                    editForm.cmdAddConnection.Text = strChange
                    Dim res As DialogResult
                    res = editForm.ShowDialog()
                    editForm.Dispose()
                End If
                RefreshConnections()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdConnect_Click(sender As Object, e As EventArgs) Handles cmdConnect.Click
        Try
            ' All connection state is reset first, so a failed or empty connect leaves no
            ' credentials from an earlier one.
            layerList = Nothing
            serverEndPointStr = ""
            userSel = ""
            passwordSel = ""
            extraSel = ""
            clearLayerList()
            If cmbConnections.SelectedIndex >= 0 Then

                Dim itemStr As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                'Search in register
                Dim userStr As String = ""
                Dim passwordStr As String = ""
                Dim extraStr As String = ""

                Dim registryStr As String = String.Empty
                Dim EndPoint As String = String.Empty
                Dim DB As String = String.Empty


                ' Unlike the other readers, this call also fetches the extra option that the layer
                ' query and the import need.
                registryStr = App.ConnectionStore.GetConnection(CONST_STR_SUBKEY_POSTGIS, itemStr, userStr, passwordStr, extraStr)

                EndPoint = Split(registryStr, CONST_ARRAY_SEPARATOR)(0)
                DB = Split(registryStr, CONST_ARRAY_SEPARATOR)(1)

                Dim layers As Dictionary(Of Integer, String) = App.LayerCatalog.getPostGISLayers(EndPoint, DB, extraStr, userStr, passwordStr)

                'pupulate checklist
                listLay.Items.Clear()
                If layers IsNot Nothing Then
                    ' A count of 0 is shown as "0", while a Nothing result leaves the "--" set by
                    ' clearLayerList.
                    labNumberLayers.Text = layers.Count.ToString
                    If layers.Count > 0 Then

                        ' State is kept only when at least one layer is returned.
                        serverEndPointStr = registryStr
                        userSel = userStr
                        passwordSel = passwordStr
                        extraSel = extraStr
                        ' Names are added in the dictionary's key enumeration order; cmdFinish
                        ' later rebuilds the selection from list positions, not ids.
                        For Each idLayer As Integer In layers.Keys
                            listLay.Items.Add(layers(idLayer))
                        Next
                        layerList = layers
                    End If
                End If

            End If
            updateZonesName()

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Re-validates after a failure too, so Finish reflects the now-cleared list.
            updateZonesName()
        End Try
    End Sub

    Private Sub listLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listLay.SelectedIndexChanged
        updateZonesName()
    End Sub

    'inputs string limited characters
    Private Sub OnKeyPressHandler( _
        ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim tb As TextBox = CType(sender, TextBox)
        Dim KeyAscii As Char = e.KeyChar
        ' A True result from FilterKeyChar sets Handled and suppresses the typed character.
        e.Handled = App.NativeMethods.FilterKeyChar(tb, KeyAscii, True)
    End Sub

    ''' <summary>
    ''' Resets only the display; the stored layer map and credentials are left as they are.
    ''' </summary>
    Private Sub clearLayerList()
        labNumberLayers.Text = "--"
        listLay.Items.Clear()
    End Sub
End Class

''' <summary>
''' The named constants this wizard imports (WelmeRio.ETUT). The connection store is the PostGIS one
''' the connection dialog knows (My.Resources.str15584), and CONST_ARRAY_SEPARATOR is the separator
''' of its saved server and database (My.Resources.str16966), one the engine also splits layer lists
''' on. CONST_HTTP_HEADER is the help page's scheme; the texts give their own names.
''' </summary>
Friend Module ETUT
    ''' <summary>
    ''' Read from resources at run time, so ReadOnly rather than Const.
    ''' </summary>
    Friend ReadOnly CONST_STR_SUBKEY_POSTGIS As String = My.Resources.str15584
    Friend Const CONST_ARRAY_SEPARATOR As String = My.Resources.str16966
    Friend Const CONST_HTTP_HEADER As String = "file://"
    ''' <summary>
    ''' Joined after the workspace directory, and the conversion page name after that, to build the
    ''' help URL in the constructor.
    ''' </summary>
    Friend Const CONST_SUBPATH_DOC_HELP As String = "CONST_SUBPATH_DOC_HELP"
    Friend Const CONST_REPORTING_POSTGIS_CONVERSION As String = "CONST_REPORTING_POSTGIS_CONVERSION"
    Friend Const strComplete As String = "strComplete"
    ''' <summary>
    ''' Shown by updateZonesName both when no connection is chosen and when no layer is selected.
    ''' </summary>
    Friend Const strRunning_error_source As String = "strRunning_error_source"
    Friend Const strDbLocation As String = "strDbLocation"
    Friend Const strChange As String = "strChange"
    Friend Const strExclamation As String = "strExclamation"
End Module
