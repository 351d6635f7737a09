' Runs a dialog that imports chosen layers from a stored connection into an existing output folder
' or file geodatabase. Picking a connection shows its endpoint, and Connect loads that endpoint's
' layer catalog and keeps the credentials that worked. The user then selects layers, an output
' location and optional extents, and Finish passes all of these to
' AlneRix.CYVOVOOutRun.ImportMultipleRESTLayers. InitializeFinishButtonStart runs after every
' relevant change and enables Finish only when a connection, at least one layer and an output path
' are all present. Finish reads the credentials saved by the last successful Connect, so Connect
' must come before Finish.
Option Strict On

Imports GeoCore
Imports GeoCore.Tools

Public Class BulkImportFromArcGISServer

    ''' <summary>
    ''' Field initializers run before the constructor body, so this path already exists when the
    ''' constructor builds the help address from it.
    ''' </summary>
    Dim helpFile As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Private GeoTypeList As List(Of GeoType)
    ''' <summary>
    ''' Reset to Nothing on every Connect and set only when the catalog returned at least one entry.
    ''' </summary>
    Dim DictListNameTitle As Dictionary(Of String, String)
    ''' <summary>
    ''' Together with currentPassword, this is filled only by a Connect that found layers and is
    ''' cleared at the start of each Connect, so Finish never reuses credentials from an older
    ''' endpoint.
    ''' </summary>
    Dim currentUserName As String
    Dim currentPassword As String
    Dim currentEndpointMetaData As String
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The help address is a looked-up prefix, the help file path, then a looked-up suffix.
        Dim help As String = App.StringTable.Lookup(26263) & helpFile & App.StringTable.Lookup(63213)
        helpBrowser.Navigate(help)
        GeoTypeList = New List(Of GeoType)
        GeoTypeList.Add(GeoType.Raster)
        GeoTypeList.Add(GeoType.Vector)
        labMessage.Text = ""
        ' Loading connections last leaves nothing selected, so Finish starts disabled with its
        ' hint message shown.
        RefreshConnections()
    End Sub

    ''' <summary>
    ''' Reloads the connection names and clears the selection, endpoint label, info labels and layer
    ''' list. GetConnectionList is called outside the Try, so its exceptions reach the caller. A
    ''' failure while filling the combo is ignored, and the Finally still updates the Finish button.
    ''' </summary>
    Friend Sub RefreshConnections()
        cmbConnections.Items.Clear()
        labEndPoint.Text = App.StringTable.Lookup(17175)
        ResetInfoControls()
        Dim connList As List(Of String) = App.ConnectionStore.GetConnectionList(App.StringTable.Lookup(9551))
        Try
            If connList.Count > 0 Then

                For Each rs As String In connList
                    cmbConnections.Items.Add(rs)
                Next
            End If
        Catch ex As Exception

        Finally
            InitializeFinishButtonStart()
        End Try


    End Sub
    Private Function IsNotGridDefinedGeoType(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.GeoType = GeoType.Raster Or item.GeoItem.GeoType = GeoType.Vector)
    End Function

    ''' <summary>
    ''' Used as the save dialog's Filter, so only folders and file geodatabases can be picked as the
    ''' output.
    ''' </summary>
    Private Function IsFolderOrGeoDatabase(ByVal item As GeoCore.Tools.FileItem) As Boolean
        Return (item.GeoItem.FileType = GeoFileType.Folder Or item.GeoItem.FileType = GeoFileType.FileGDB)
    End Function

    ''' <summary>
    ''' Asks for the output location, but only after layers are selected. A cancelled dialog leaves
    ''' an empty path. A chosen path that is not an existing directory is rejected and the text box
    ''' is cleared. Either case disables Finish through txtResult_TextChanged.
    ''' </summary>
    Private Sub cmdResult_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResult.Click
        Try
            If (listLay.SelectedItems.Count = 0) Then
                MsgBox(App.StringTable.Lookup(62110), vbOKOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim fileName As String
            Dim dialog As New ValbeLix
            Dim pathDefault As String = App.AppGlobals.Settings.outputDialogPath
            dialog.SetPath(pathDefault)
            dialog.Text = App.StringTable.Lookup(62161)
            dialog.Filter = AddressOf IsFolderOrGeoDatabase

            Dim FileItem As GeoFileItem = dialog.SaveToWorkplace

            If (FileItem Is Nothing = False) Then
                fileName = FileItem.FullFileName

                'remember last path
                App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(FileItem.FullFileName)

                'fol or gdb must already exist
                Dim outFoldExists As Boolean = IO.Directory.Exists(fileName)
                If outFoldExists = False Then
                    MsgBox(App.StringTable.Lookup(62196) & fileName)
                    txtResult.Text = String.Empty
                    Exit Sub
                End If
            Else
                fileName = String.Empty
            End If
            txtResult.Text = Trim(fileName)
            InitializeFinishButtonStart()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Builds the import arguments from the form's state and shows the outcome in the shared result
    ''' dialog, then closes this form.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click

        Dim runner As New AlneRix.CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim outsFile As String = txtResult.Text

        ' The URL comes from the endpoint label, which the selection handler fills. The
        ' credentials come from the last Connect.
        Dim cleanurl As String = labEndPoint.Text
        Dim layList As String = String.Empty
        ' Each selected layer's text is followed by the separator from entry 5274. With items A
        ' and C selected and separator s, the list is "AsCs", with a trailing separator.
        For iLayer As Integer = 0 To listLay.Items.Count - 1
            If listLay.SelectedIndices.Contains(iLayer) = True Then
                layList = layList & listLay.Items(iLayer).ToString & App.StringTable.Lookup(5274)
            End If
        Next
        Dim extents As String = String.Empty
        ' Extents are sent as minX, minY, maxX, maxY joined by the same separator. If any box is
        ' not numeric, they are dropped without a message and an empty string is passed.
        If chkExtents.Checked = True Then
            If IsNumeric(txtMinX.Text) And IsNumeric(txtMinY.Text) And IsNumeric(txtMaxX.Text) And IsNumeric(txtMaxY.Text) Then
                extents = txtMinX.Text & App.StringTable.Lookup(5274) & txtMinY.Text & App.StringTable.Lookup(5274) & txtMaxX.Text & App.StringTable.Lookup(5274) & txtMaxY.Text
            End If
        End If
        Dim res As Integer = runner.ImportMultipleRESTLayers(cleanurl, layList, outsFile, extents, currentUserName, currentPassword)

        ' Zero means success. Any other code clears the stored result path and appends the text
        ' GetLastError returns for that code.
        If (res = 0) Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502) & AlneRix.CYVOVOOutRun.GetLastError(res.ToString)
        End If
        ' The result dialog opens at this form's top-left corner and takes this form's owner,
        ' because this form is closed and disposed right after it returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtResult.TextChanged

        InitializeFinishButtonStart()
    End Sub
    ''' <summary>
    ''' Checks run in order: connection selected, then at least one layer, then a non-blank output
    ''' path. The first failing check sets its message and disables Finish. The first two checks
    ''' share one message.
    ''' </summary>
    Private Sub InitializeFinishButtonStart()

        If cmbConnections.SelectedIndex < 0 Then
            labMessage.Text = App.StringTable.Lookup(60594)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        If (listLay.SelectedItems.Count < 1) Then
            labMessage.Text = App.StringTable.Lookup(60594)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim resName As String = txtResult.Text
        If Trim(resName).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(62263)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        labMessage.Text = ""
        cmdFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Opens the connection dialog for this connection kind with the database and port fields
    ''' hidden. The list is reloaded afterwards whatever the outcome, which clears the current
    ''' selection and layers.
    ''' </summary>
    Private Sub cmdAddConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddConnection.Click
        Dim dialogAdd As New frmETAddConnection(App.StringTable.Lookup(9551))

        If ((dialogAdd Is Nothing = False) And (dialogAdd.IsDisposed = False)) Then
            dialogAdd.labDatabase.Visible = False
            dialogAdd.labPort.Visible = False
            dialogAdd.txtDatabase.Visible = False
            dialogAdd.txtPort.Visible = False
            dialogAdd.StartPosition = FormStartPosition.Manual
            dialogAdd.Left = Me.Left
            dialogAdd.Top = Me.Top
            dialogAdd.cmdAddConnection.Text = App.StringTable.Lookup(17044)

            dialogAdd.ShowDialog()
            dialogAdd.Dispose()
        End If
        RefreshConnections()
    End Sub

    ''' <summary>
    ''' Switching connections always clears the layer list and info labels, so layers must be
    ''' reloaded with Connect. Only the endpoint is shown here, and the user and password read back
    ''' are dropped.
    ''' </summary>
    Private Sub cmbConnections_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbConnections.SelectedIndexChanged

        Try

            ResetInfoControls()


            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim nameConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString

                Dim user As String = ""
                Dim pwd As String = ""
                Dim endPoint As String = App.ConnectionStore.GetConnection(App.StringTable.Lookup(9551), nameConnection, user, pwd, App.StringTable.Lookup(17426))
                labEndPoint.Text = endPoint
            End If
            InitializeFinishButtonStart()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean result is not checked, and the list is reloaded either way.
    ''' </summary>
    Private Sub cmdDeleteConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteConnection.Click
        Try
            If (cmbConnections.SelectedIndex < 0) Then Exit Sub
            Dim nameConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
            Dim deleted As Boolean = App.ConnectionStore.DeleteConnection(App.StringTable.Lookup(9551), nameConnection)
            RefreshConnections()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The edit dialog gets the stored name, endpoint and user. The password box is left empty
    ''' rather than filled with the stored value.
    ''' </summary>
    Private Sub cmdEditConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditConnection.Click

        Try
            If (cmbConnections.SelectedIndex < 0) Then Exit Sub
            Dim nameConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
            Dim user As String = ""
            Dim pwd As String = ""
            Dim endPoint As String = App.ConnectionStore.GetConnection(App.StringTable.Lookup(9551), nameConnection, user, pwd, App.StringTable.Lookup(17426))

            Dim dialogAdd As New frmETAddConnection(App.StringTable.Lookup(9551), nameConnection)

            If ((dialogAdd Is Nothing = False) And (dialogAdd.IsDisposed = False)) Then
                dialogAdd.labDatabase.Visible = False
                dialogAdd.labPort.Visible = False
                dialogAdd.txtDatabase.Visible = False
                dialogAdd.txtPort.Visible = False
                dialogAdd.StartPosition = FormStartPosition.Manual
                dialogAdd.Left = Me.Left
                dialogAdd.Top = Me.Top
                dialogAdd.txtConnectionName.Text = nameConnection
                dialogAdd.txtEndPoint.Text = endPoint
                dialogAdd.txtUser.Text = user
                dialogAdd.txtPassword.Text = ""
                dialogAdd.cmdAddConnection.Text = App.StringTable.Lookup(17391)

                dialogAdd.ShowDialog()
                dialogAdd.Dispose()
            End If
            RefreshConnections()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the previous catalog and credentials first, so a failed or empty Connect leaves none
    ''' behind.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConnect.Click
        Try
            DictListNameTitle = Nothing
            currentEndpointMetaData = ""
            currentUserName = ""
            currentPassword = ""
            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim nameConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                Dim user As String = ""
                Dim pwd As String = ""
                Dim endPoint As String = App.ConnectionStore.GetConnection(App.StringTable.Lookup(9551), nameConnection, user, pwd, App.StringTable.Lookup(17426))

                Dim catalog As New App.ExportSettings
                ' The catalog object is passed in, and its properties are read into the info
                ' labels below. The list shows the dictionary values, not its keys.
                Dim catDict As Dictionary(Of String, String) = App.LayerCatalog.getAllLayersAndTables(endPoint, user, pwd, catalog)
                listLay.Items.Clear()
                If (catDict Is Nothing = False) Then
                    labNumberLayers.Text = catDict.Count.ToString
                    ' Credentials and the dictionary are kept only when at least one layer or
                    ' table came back.
                    If (catDict.Count > 0) Then
                        currentEndpointMetaData = endPoint
                        currentUserName = user
                        currentPassword = pwd

                        For Each Key As String In catDict.Keys
                            listLay.Items.Add(catDict(Key))
                        Next

                        DictListNameTitle = catDict
                    End If
                End If

                If (catalog Is Nothing = False) Then
                    labDescription.Text = catalog.FilePrefix
                    labCopiright.Text = catalog.FileSuffix
                    labMinX.Text = catalog.Format.MinX.ToString
                    labMinY.Text = catalog.Format.MinY.ToString
                    labMaxX.Text = catalog.Format.MaxX.ToString
                    labMaxY.Text = catalog.Format.MaxY.ToString
                End If
            End If
            InitializeFinishButtonStart()
        Catch ex As Exception
            MsgBox(ex.Message)
            ResetInfoControls()
            InitializeFinishButtonStart()
        End Try
    End Sub


    Private Sub listLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listLay.SelectedIndexChanged
        InitializeFinishButtonStart()
    End Sub

    ''' <summary>
    ''' Shared by all four extent boxes. Setting Handled to True drops the key, and FilterKeyChar
    ''' decides which keys are dropped.
    ''' </summary>
    Private Sub NumericKeyPressChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinX.KeyPress, txtMaxY.KeyPress, txtMinY.KeyPress, txtMaxX.KeyPress
        Dim thisTextBox As TextBox = CType(sender, TextBox)
        Dim key As Char = e.KeyChar
        e.Handled = App.NativeMethods.FilterKeyChar(thisTextBox, key, True)


    End Sub

    ''' <summary>
    ''' Unchecking clears and locks the boxes, so values typed earlier do not come back when extents
    ''' are checked again.
    ''' </summary>
    Private Sub chkExtents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExtents.CheckedChanged
        If (chkExtents.Checked = True) Then

            txtMinX.Enabled = True
            txtMinY.Enabled = True
            txtMaxX.Enabled = True
            txtMaxY.Enabled = True
        Else

            txtMinX.Text = ""
            txtMinY.Text = ""
            txtMaxX.Text = ""
            txtMaxY.Text = ""
            txtMinX.Enabled = False
            txtMinY.Enabled = False
            txtMaxX.Enabled = False
            txtMaxY.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Puts the entry 17175 placeholder in every info label, as RefreshConnections does for the
    ''' endpoint label. It also empties the layer list, which leaves Finish with no selection.
    ''' </summary>
    Private Sub ResetInfoControls()
        labDescription.Text = App.StringTable.Lookup(17175)
        labCopiright.Text = App.StringTable.Lookup(17175)
        labMinX.Text = App.StringTable.Lookup(17175)
        labMinY.Text = App.StringTable.Lookup(17175)
        labMaxX.Text = App.StringTable.Lookup(17175)
        labMaxY.Text = App.StringTable.Lookup(17175)
        labNumberLayers.Text = App.StringTable.Lookup(17175)
        listLay.Items.Clear()
    End Sub
End Class
