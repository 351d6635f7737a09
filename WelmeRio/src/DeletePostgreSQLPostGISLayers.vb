' A Windows Forms dialog that deletes chosen layers from a saved PostgreSQL/PostGIS connection.
' The constructor opens the help page and fills the connection combo. Picking a connection shows
' its server and database. Connect lists that database's layers and keeps user, password and port
' in fields. Finish joins the selected layer names and passes them, with those stored credentials,
' to the engine's delete call, then shows the shared result dialog. Every change to the connection
' list or selection first clears the layer list, and updateCmdFinish keeps Finish disabled until
' both a connection and a layer are selected.
Imports AlneRix.CYVOVOStructures
Imports GeoCore
Imports AlneRix
Imports GeoCore.Tools
Imports App

Public Class DeletePostgreSQLPostGISLayers
    ''' <summary>
    ''' Built when the field is initialized, before the constructor body runs, from the workspace
    ''' directory plus the help file constant.
    ''' </summary>
    Private m_helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & LAYER_DELET_POSTGRES_POSTGIS_HELP
    ''' <summary>
    ''' Holds Point and Polyline once the constructor runs; the shown code adds to it but never
    ''' reads it.
    ''' </summary>
    Private m_listFileTypes As List(Of GeoType)
    ''' <summary>
    ''' Set only after Connect gets a non-empty layer dictionary; every Connect first resets it to
    ''' Nothing.
    ''' </summary>
    Private m_dicLayer As Dictionary(Of Integer, String)

    ''' <summary>
    ''' These four fields stay empty until a Connect finds at least one layer; Finish then sends the
    ''' stored port, user and password to the delete call.
    ''' </summary>
    Private m_connectionString As String
    Private m_DBUserGet As String
    Private m_DBPasswordGet As String
    Private m_DBPortGet As String
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ' Open the help in the web browser
        Dim uri As String
        uri = "file://" & m_helpFile & "#" & VERTEX_HELP_INDEX
        helpBrowser.Navigate(uri)

        m_listFileTypes = New List(Of GeoType)
        m_listFileTypes.Add(GeoType.Point)
        m_listFileTypes.Add(GeoType.Polyline)
        labMessage.Text = ""
        ' The combo is emptied here with nothing selected, so the layer list is cleared and Finish
        ' starts disabled.
        LoadConnections()

    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the stored PostGIS connections, resetting the endpoint label and the
    ''' layer list first. If the list call throws, or returns Nothing so that Count throws, the
    ''' Catch ignores it and the combo stays empty.
    ''' </summary>
    Friend Sub LoadConnections()
        cmbConnections.Items.Clear()
        labEndPoint.Text = VALUE_V_NULL
        updateLayerList()
        Dim listConnect As List(Of String)
        listConnect = GetConnectionList(VALUE_DB_POSTGIS_POSTGRESS_NAME)

        Try

            If listConnect.Count > 0 Then
                Dim endLine As String
                Dim index As Integer
                For Each endLine In listConnect
                    index = cmbConnections.Items.Add(endLine)
                Next
            End If

        Catch ex As Exception
        Finally
            ' Runs on success and on failure; since the combo was just cleared, SelectedIndex is
            ' -1 and Finish ends disabled.
            updateCmdFinish()

        End Try
    End Sub
    ''' <summary>
    ''' True for point or polyline geometry; Or evaluates both comparisons.
    ''' </summary>
    Private Function filterVectorLayer(ByVal fileItem As FileItem) As Boolean
        Return (fileItem.GeoItem.GeoType = GeoType.Point) Or _
                (fileItem.GeoItem.GeoType = GeoType.Polyline)
    End Function
    ''' <summary>
    ''' True when the file type is FileGDB or Shapefile.
    ''' </summary>
    Private Function filterVectorPostGIS(ByVal fileItem As FileItem) As Boolean
        Return (fileItem.GeoItem.FileType = GeoFileType.FileGDB) Or _
               (fileItem.GeoItem.FileType = GeoFileType.Shapefile)
    End Function

    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click


        Dim outRun As New AlneRix.CYVOVOOutRun(True, "delete layers from postgresql/postgis")
        Dim endPoint As String
        Dim databaseName As String
        ' Server and database come from the labels set on selection, while port and credentials
        ' come from the fields set by Connect.
        endPoint = labEndPoint.Text

        databaseName = labDatabase.Text

        Dim layers As String
        layers = String.Empty
        Dim indexItem As Integer
        ' Adds each selected name followed by TOKEN in list order, so selecting "roads" and
        ' "wells" gives "roads" & TOKEN & "wells" & TOKEN, with TOKEN also at the end.
        For indexItem = 0 To listLay.Items.Count - 1
            If listLay.SelectedIndices.Contains(indexItem) Then
                layers = layers & listLay.Items.Item(indexItem).ToString & TOKEN
            End If
        Next indexItem


        Dim ok As Integer
        ok = outRun.DeletePostGISLayers(endPoint, databaseName, layers, m_DBPortGet, m_DBUserGet, m_DBPasswordGet)
        ' A return of 0 is treated as success; any other value clears ResultStore.ResultPath and
        ' points the user to the error log.
        If ok = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Process realized."
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Errors exist. View Error Log."
        End If
        ' The shared result dialog opens modally at this form's top-left corner and is owned by
        ' this form's owner; this form closes and is disposed only after it returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Close()
        Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Close()
    End Sub

    ''' <summary>
    ''' This has no Handles clause; the listLay event is wired to UpListLay, which does the same
    ''' work.
    ''' </summary>
    Private Sub listLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        updateCmdFinish()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a connection is selected and at least one layer is selected;
    ''' both failing cases show the same message.
    ''' </summary>
    Private Sub updateCmdFinish()

        If cmbConnections.SelectedIndex < 0 Then
            labMessage.Text = "Select one item in the list to connect."
            cmdFinish.Enabled = False
        Else
            If listLay.SelectedItems.Count < 1 Then
                labMessage.Text = "Select one item in the list to connect."
                cmdFinish.Enabled = False
            Else
                labMessage.Text = ""
                cmdFinish.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The add dialog's result is ignored; the connection list is reloaded either way, which clears
    ''' the current selection and layers.
    ''' </summary>
    Private Sub cmdAddConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddConnection.Click
        Dim returnCode As DialogResult
        Dim addConnectionForm As New frmETAddConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME)
        If Not addConnectionForm Is Nothing And Not addConnectionForm.IsDisposed Then
            addConnectionForm.labDatabase.Visible = True
            addConnectionForm.labPort.Visible = True
            addConnectionForm.txtDatabase.Visible = True
            addConnectionForm.txtPort.Visible = True
            addConnectionForm.labServer.Text = "Server:"
            addConnectionForm.StartPosition = FormStartPosition.Manual
            addConnectionForm.Left = Me.Left
            addConnectionForm.Top = Me.Top
            addConnectionForm.cmdAddConnection.Text = "New connection"
            returnCode = addConnectionForm.ShowDialog()
            addConnectionForm.Dispose()
        End If
        LoadConnections()
    End Sub

    ''' <summary>
    ''' The layer list is cleared before anything else, so layers from the previous connection never
    ''' stay on screen.
    ''' </summary>
    Private Sub cmbConnections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConnections.SelectedIndexChanged

        Try
            updateLayerList()
            If cmbConnections.SelectedIndex >= 0 Then
                Dim text As String
                text = cmbConnections.Items.Item(cmbConnections.SelectedIndex).ToString
                Dim user As String
                Dim password As String

                user = ""
                password = ""
                Dim connectionStringGet As String
                ' The stored value splits on TOKEN into server (part 0) and database (part 1); if
                ' part 1 is missing, the index throws and the message box shows the error. The
                ' port argument is a constant here, while Connect passes a variable whose value it
                ' uses later.
                connectionStringGet = GetConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME, text, user, password, VALUE_V_NULL_F)
                labEndPoint.Text = Split(connectionStringGet, TOKEN)(0)
                labDatabase.Text = Split(connectionStringGet, TOKEN)(1)
            End If

            updateCmdFinish()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean result of the delete is not checked; the list is reloaded either way.
    ''' </summary>
    Private Sub cmdDeleteConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteConnection.Click

        Try
            If cmbConnections.SelectedIndex >= 0 Then
                Dim text As String
                text = cmbConnections.Items.Item(cmbConnections.SelectedIndex).ToString
                Dim resDelete As Boolean
                resDelete = DeleteConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME, text)
                LoadConnections()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The edit dialog is prefilled with the name, the whole stored string (server, TOKEN and
    ''' database) as the endpoint, and the user; the password box is left blank.
    ''' </summary>
    Private Sub cmdEditConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditConnection.Click

        Try
            If cmbConnections.SelectedIndex >= 0 Then
                Dim text As String
                text = cmbConnections.Items.Item(cmbConnections.SelectedIndex).ToString
                Dim user As String
                Dim password As String
                user = ""
                password = ""
                Dim connectionStringGet As String
                connectionStringGet = GetConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME, text, user, password, VALUE_V_NULL_F)
                Dim addConnectionForm As New frmETAddConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME, text)
                If Not addConnectionForm Is Nothing And Not addConnectionForm.IsDisposed Then
                    addConnectionForm.labDatabase.Visible = True
                    addConnectionForm.labPort.Visible = True
                    addConnectionForm.txtDatabase.Visible = True
                    addConnectionForm.txtPort.Visible = True
                    addConnectionForm.StartPosition = FormStartPosition.Manual
                    addConnectionForm.Left = Me.Left
                    addConnectionForm.Top = Me.Top
                    addConnectionForm.txtConnectionName.Text = text
                    addConnectionForm.txtEndPoint.Text = connectionStringGet
                    addConnectionForm.txtUser.Text = user
                    addConnectionForm.txtPassword.Text = ""
                    addConnectionForm.cmdAddConnection.Text = "Edit connection"
                    addConnectionForm.ShowDialog()
                    addConnectionForm.Dispose()
                End If

                LoadConnections()

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click

        Try
            ' Clearing all stored state first means a failed or empty Connect leaves no
            ' credentials from an earlier connection for Finish to use.
            m_dicLayer = Nothing
            m_connectionString = ""
            m_DBUserGet = ""
            m_DBPasswordGet = ""
            m_DBPortGet = ""
            If cmbConnections.SelectedIndex >= 0 Then
                Dim text As String
                text = cmbConnections.Items.Item(cmbConnections.SelectedIndex).ToString

                Dim userGet As String
                Dim passwordGet As String
                Dim dbPortGet As String
                userGet = ""
                passwordGet = ""
                dbPortGet = ""
                Dim connectionStringGet As String
                connectionStringGet = GetConnection(VALUE_DB_POSTGIS_POSTGRESS_NAME, text, userGet, passwordGet, dbPortGet)
                Dim endPoint As String
                Dim dbName As String
                endPoint = Split(connectionStringGet, TOKEN)(0)
                dbName = Split(connectionStringGet, TOKEN)(1)
                Dim dicLayer As Dictionary(Of Integer, String)
                dicLayer = LayerCatalog.GetPostGISLayers(endPoint, dbName, dbPortGet, userGet, passwordGet)
                ' Count is read before the Nothing check, so a Nothing result throws here and is
                ' reported by the message box.
                labNumberLayers.Text = dicLayer.Count.ToString
                listLay.Items.Clear()
                If Not dicLayer Is Nothing Then
                    If dicLayer.Count > 0 Then
                        m_connectionString = connectionStringGet
                        m_DBUserGet = userGet
                        m_DBPasswordGet = passwordGet
                        m_DBPortGet = dbPortGet
                        Dim index As Integer

                        ' Items are added in the dictionary's key order; a list index is not a
                        ' dictionary key, and Finish uses only the item text.
                        For Each index In dicLayer.Keys
                            Dim localIndex As Integer
                            localIndex = listLay.Items.Add(dicLayer(index))
                        Next
                        m_dicLayer = dicLayer
                    End If

                End If

            End If

            updateCmdFinish()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The handler actually wired to listLay, so each selection change re-checks whether Finish may
    ''' be enabled.
    ''' </summary>
    Private Sub UpListLay(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listLay.SelectedIndexChanged
        updateCmdFinish()

    End Sub


    ''' <summary>
    ''' Not wired by a Handles clause; when used, it casts sender to TextBox and sets Handled to
    ''' FilterKeyChar's result, so True drops the key.
    ''' </summary>
    Private Sub cmdDBPort_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim localSender As TextBox
        localSender = CType(sender, TextBox)
        Dim localEInt As Char
        localEInt = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(localSender, localEInt, True)

    End Sub

    ''' <summary>
    ''' Resets the layer count label to the null marker and empties the list, but leaves m_dicLayer
    ''' and the stored credentials as they are.
    ''' </summary>
    Private Sub updateLayerList()
        labNumberLayers.Text = VALUE_V_NULL
        listLay.Items.Clear()
    End Sub
End Class

Namespace Global.AlneRix
    ''' <summary>
    ''' The named constants DeletePostgreSQLPostGISLayers imports (AlneRix.CYVOVOStructures). The
    ''' connection store is the PostGIS one the connection dialog knows (My.Resources.str15584), and
    ''' TOKEN the separator of its saved server and database (My.Resources.str16966), one the engine
    ''' also splits layer lists on. The rest give their own names.
    ''' </summary>
    Friend Module CYVOVOStructures
        ''' <summary>
        ''' Declared ReadOnly, so its value is read from the resource when the module is
        ''' initialized.
        ''' </summary>
        Friend ReadOnly VALUE_DB_POSTGIS_POSTGRESS_NAME As String = Global.WelmeRio.My.Resources.str15584
        Friend Const TOKEN As String = Global.WelmeRio.My.Resources.str16966
        Friend Const VALUE_V_NULL As String = "VALUE_V_NULL"
        Friend Const VALUE_V_NULL_F As String = "VALUE_V_NULL_F"
        Friend Const LAYER_DELET_POSTGRES_POSTGIS_HELP As String = "LAYER_DELET_POSTGRES_POSTGIS_HELP"
        Friend Const VERTEX_HELP_INDEX As String = "VERTEX_HELP_INDEX"
    End Module
End Namespace
