' A wizard form that sends the map layers the user picks to a PostGIS database through the AlneRix
' export engine. The user picks layers into lst2, chooses a stored connection from cmbConnections
' and presses Connect, which fetches the database's layers and caches the connection's user,
' password and remaining value in the op fields. Wizardfinish is called after every change and
' enables Finish only when layers are listed, a connection is selected and a connect has succeeded
' since the last change. Finish joins the listed layers in list order, runs the export, shows the
' shared result dialog and then closes the wizard.
Imports App
Imports System.IO
Imports System.Windows.Forms

Public Class ExportToPostgreSQLPostGIS
    ''' <summary>
    ''' Full path of the wizard's help page under the workspace directory; the constructor opens it
    ''' in helpBrowser as a file URL.
    ''' </summary>
    Dim pWizHelp As String = App.AppContext.Workspace.Info.DirectoryPath & "\Forms_Help\ExportToPostgreSQLPostGIS.htm"
    Dim magTypes As List(Of GeoCore.GeoType)
    Dim dicEnds As Dictionary(Of Integer, String)
    ''' <summary>
    ''' These four are cleared at the start of each Connect and filled only when the layer query
    ''' returns a dictionary; Finish passes opUser, opPassword and opEndPoint to the engine.
    ''' </summary>
    Dim opPgDbs As String
    Dim opUser As String
    Dim opPassword As String
    Dim opEndPoint As String

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim page As String
        page = "file://" + pWizHelp + "#Intro"
        Me.helpBrowser.Navigate(page)

        ' Holds the polyline and polygon types, the same two that filterInputs accepts.
        magTypes = New List(Of GeoCore.GeoType)
        magTypes.Add(GeoCore.GeoType.Polyline)
        magTypes.Add(GeoCore.GeoType.Polygon)
        labMessage.Text = ""

        setConnectionList()
    End Sub

    ''' <summary>
    ''' Rebuilds the connection combo from the store. Clearing the items also clears the selection,
    ''' so the endpoint and layer-count labels go back to their placeholder text and Finish is
    ''' disabled until a connection is picked and connected again.
    ''' </summary>
    Friend Sub setConnectionList()
        cmbConnections.Items.Clear()
        labEndPoint.Text = StringTable.Lookup(17175)
        SetListBoxNumLayers()

        Dim pbList As List(Of String)
        pbList = ConnectionStore.GetConnectionList(StringTable.Lookup(9978))

        ' An exception while filling the combo is swallowed, and Finally still re-checks the
        ' wizard state.
        Try

            If pbList.Count > 0 Then
                For Each prod As String In pbList
                    Dim itemIdx = cmbConnections.Items.Add(prod)
                Next
            End If

        Catch ex As Exception
        Finally
            Wizardfinish()

        End Try


    End Sub

    ''' <summary>
    ''' Dialog filter: True for polyline or polygon items.
    ''' </summary>
    Private Function filterInputs(ByVal it As GeoCore.Tools.FileItem) As Boolean
        Return it.GeoItem.GeoType = GeoCore.GeoType.Polyline Or it.GeoItem.GeoType = GeoCore.GeoType.Polygon
    End Function

    ''' <summary>
    ''' True for items that are shapefiles or MapInfo files.
    ''' </summary>
    Private Function filterShape(ByVal it As GeoCore.Tools.FileItem) As Boolean
        Return it.GeoItem.FileType = GeoCore.GeoFileType.Shapefile Or it.GeoItem.FileType = GeoCore.GeoFileType.MapInfo
    End Function


    ''' <summary>
    ''' The endpoint and database sent to the engine come from the labels filled when the connection
    ''' was selected.
    ''' </summary>
    Private Sub cmdFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFinish.Click

        '
        ' Start the PostGIS conversion with AlneRix
        '
        Dim privET As New AlneRix.CYVOVOOutRun(True, "LogfileEXPORTtoPostGIS")
        Dim pbEndPoint As String = Me.labEndPoint.Text
        Dim pbDbs As String = Me.labDatabase.Text
        Dim fnPrivateFilein As String = String.Empty
        ' Joins the layers in their list order with a trailing separator. For example, items A and
        ' B give "A;B;", so the up and down buttons set the export order.
        For itIdx As Integer = 0 To Me.lst2.Items.Count - 1
            fnPrivateFilein &= Me.lst2.Items(itIdx).ToString & ";"
        Next
        ' Zero is the engine's success (text 19852); any other value is a failure (text 45502).
        ' opEndPoint holds the port read with the connection.
        Dim numImported = privET.ExportLayersToPostGIS(fnPrivateFilein, pbEndPoint, pbDbs, Me.opEndPoint, Me.opUser, Me.opPassword)

        ' On failure the shared ResultPath is also cleared before the message is set.
        If numImported = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            '
            ' Conversion ending
            '
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If

        '
        ' Show messag box result
        '
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        ' Places the modal result dialog at the wizard's position and gives it the wizard's owner.
        ' The wizard is closed and disposed only after that dialog returns.
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim diagres = App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first one that fails sets its message and disables
    ''' Finish. With an empty layer list, message 61148 is shown whatever the connection state.
    ''' </summary>
    Private Sub Wizardfinish()
        If lst2.Items.Count = 0 Then
            Me.labMessage.Text = StringTable.Lookup(61148)
            cmdFinish.Enabled = False
            Exit Sub
        End If
        If cmbConnections.SelectedIndex < 0 Then
            Me.labMessage.Text = StringTable.Lookup(61694)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' The layer-count label keeps its placeholder until cmdConnect gets a layer dictionary
        ' back. A count of "0" still differs from the placeholder and passes this check.
        If Me.labNumberLayers.Text = StringTable.Lookup(17175) Then
            Me.labMessage.Text = StringTable.Lookup(61694)
            cmdFinish.Enabled = False
            Exit Sub
        End If

        ' All checks passed: clear the message and allow Finish.
        Me.labMessage.Text = ""
        cmdFinish.Enabled = True


    End Sub

    Private Sub cmdAddConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddConnection.Click
        Dim diaConn As New frmETAddConnection(StringTable.Lookup(9978))
        ' The Postgres-specific database and port fields are shown on the shared connection dialog
        ' before it opens at the wizard's position.
        If diaConn IsNot Nothing And Not diaConn.IsDisposed Then

            diaConn.labDatabase.Visible = True
            diaConn.labPort.Visible = True
            diaConn.txtDatabase.Visible = True
            diaConn.txtPort.Visible = True
            diaConn.labServer.Text = StringTable.Lookup(60679)

            diaConn.StartPosition = FormStartPosition.Manual
            diaConn.Left = Me.Left
            diaConn.Top = Me.Top
            diaConn.cmdAddConnection.Text = StringTable.Lookup(17044)
            diaConn.ShowDialog()
            diaConn.Dispose()

        End If

        ' Refresh ALL
        setConnectionList()


    End Sub

    ''' <summary>
    ''' Changing the selection resets the layer count first, so an earlier Connect no longer counts
    ''' toward enabling Finish.
    ''' </summary>
    Private Sub cmbConnections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbConnections.SelectedIndexChanged
        Try
            SetListBoxNumLayers()
            If cmbConnections.SelectedIndex >= 0 Then ' user selected a connection
                Dim selConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                Dim pwUser As String = ""
                Dim pwPassword As String = ""
                Dim parProduct As String = StringTable.Lookup(9978)
                Dim selKeyName As String = selConnection
                Dim selValue As String
                Dim pwRemaining As String = StringTable.Lookup(17426)
                selValue = ConnectionStore.GetConnection(parProduct, selKeyName, pwUser, pwPassword, pwRemaining)

                ' End Point, database
                labEndPoint.Text = Split(selValue, StringTable.Lookup(10064))(0)
                ' The stored value is the endpoint and the database joined by the separator text.
                ' A value without that separator makes index 1 fail, and the catch below reports
                ' it in a message box.
                labDatabase.Text = Split(selValue, StringTable.Lookup(10064))(1)

            End If
            Wizardfinish()


        Catch exc As Exception
            MsgBox(exc.Message)
        End Try

    End Sub

    Private Sub cmdDeleteConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteConnection.Click

        Try
            ' DeleteConnection's result is ignored, and the list is reloaded either way.
            If (cmbConnections.SelectedIndex >= 0) Then ' user selected a connection
                Dim selConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                Dim parProduct As String = StringTable.Lookup(9978)
                Dim end_point As Boolean = ConnectionStore.DeleteConnection(parProduct, selConnection)
                setConnectionList()

            End If
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try


    End Sub

    Private Sub cmdEditConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditConnection.Click
        Dim pwUser As String = ""
        Dim pwPassword As String = ""

        Try
            If (cmbConnections.SelectedIndex >= 0) Then ' user selected a connection
                Dim selConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                Dim parProduct As String = StringTable.Lookup(9978)
                Dim selKeyName As String = selConnection
                Dim pwRemaining As String = StringTable.Lookup(17426)
                ' GetConnection's return value, the same one the other handlers split into
                ' endpoint and database, goes into the endpoint box unchanged, and the user name
                ' is filled from the store.
                Dim pwEndPoint As String = ConnectionStore.GetConnection(parProduct, selKeyName, pwUser, pwPassword, pwRemaining)
                Dim diaConn As New frmETAddConnection(StringTable.Lookup(9978), selConnection)

                If diaConn IsNot Nothing And Not diaConn.IsDisposed Then
                    diaConn.labDatabase.Visible = True
                    diaConn.labPort.Visible = True
                    diaConn.txtDatabase.Visible = True
                    diaConn.txtPort.Visible = True
                    diaConn.StartPosition = FormStartPosition.Manual
                    diaConn.Left = Me.Left
                    diaConn.Top = Me.Top

                    diaConn.txtConnectionName.Text = selConnection
                    diaConn.txtEndPoint.Text = pwEndPoint
                    diaConn.txtUser.Text = pwUser
                    ' The password box is left blank rather than filled with the stored password.
                    diaConn.txtPassword.Text = ""
                    diaConn.cmdAddConnection.Text = StringTable.Lookup(17391)
                    diaConn.ShowDialog()
                    diaConn.Dispose()

                End If
                setConnectionList()
            End If

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try


    End Sub

    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdConnect.Click

        Try
            ' Cached credentials and the layer count are reset before anything else, so a failed
            ' or thrown Connect leaves Finish disabled.
            dicEnds = Nothing
            opPgDbs = ""
            opUser = ""
            opPassword = ""
            opEndPoint = ""
            SetListBoxNumLayers()

            If (cmbConnections.SelectedIndex >= 0) Then ' user selected a connection

                '
                ' Get connection parameters
                '
                Dim selConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                Dim pwUser As String = ""
                Dim pwPassword As String = ""
                Dim pwRemaining As String = ""
                Dim parProduct As String = StringTable.Lookup(9978)
                Dim selKeyName As String = selConnection
                ' Unlike the selection handler, pwRemaining starts empty here before the store
                ' fills it.
                Dim selValue As String = ConnectionStore.GetConnection(parProduct, selKeyName, pwUser, pwPassword, pwRemaining)
                Dim pwServer As String = Split(selValue, StringTable.Lookup(10064))(0)
                Dim pwDbName As String = Split(selValue, StringTable.Lookup(10064))(1)

                '
                ' Get the layers from GDAL PostGIS library
                '
                Dim layers As Dictionary(Of Integer, String) = LayerCatalog.GetPostGISLayers(pwServer, pwDbName, pwRemaining, pwUser, pwPassword)

                ' Only a non-Nothing result commits the connection values, and the layer count
                ' written here is what lets Wizardfinish enable Finish.
                If layers IsNot Nothing Then
                    opPgDbs = selValue
                    opUser = pwUser
                    opPassword = pwPassword
                    opEndPoint = pwRemaining
                    labNumberLayers.Text = layers.Count.ToString
                End If
            End If

            Wizardfinish()

        Catch exc As Exception
            MsgBox(exc.Message)
            ' Re-checks after an error so the button reflects the reset state.
            Wizardfinish()
        End Try
    End Sub

    Private Sub txtcbConnectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Wizardfinish()

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler. Setting e.Handled to
    ''' True suppresses the typed key.
    ''' </summary>
    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim tmp = CType(sender, TextBox)

        e.Handled = NativeMethods.FilterKeyChar(tmp, e.KeyChar, True)

    End Sub

    ''' <summary>
    ''' Writes the placeholder text that Wizardfinish compares against to detect that no Connect has
    ''' succeeded.
    ''' </summary>
    Private Sub SetListBoxNumLayers()
        labNumberLayers.Text = StringTable.Lookup(17175)
    End Sub

    Private Sub cmdLayersToClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLayersToClip.Click

        Try

            Dim fnPrivateFilein As String
            Dim pIn As GeoCore.GeoFileItem

            Dim GwFileDia As GeoCore.Tools.ValbeLix = New GeoCore.Tools.ValbeLix
            Dim setPath As String = AppGlobals.Settings.inputDialogPath
            GwFileDia.SetPath(setPath)
            ' Only polyline and polygon items are offered, and several can be chosen at once.
            GwFileDia.Filter = AddressOf filterInputs
            GwFileDia.MultiSelect = True
            GwFileDia.ShowDialog()


            Dim numFiles As Integer = GwFileDia.SelectedItems.Count
            pIn = GwFileDia.GeoFileItem

            If numFiles < 1 Then
                Exit Sub
            End If

            ' Each selected item's full feature name is appended after any existing entries.
            ' Adding the same feature twice lists it twice.
            For i As Integer = 0 To GwFileDia.SelectedItems.Count - 1

                Dim ffiles As String = GwFileDia.SelectedItems(i).FullFeatureName
                Dim itemIdx = lst2.Items.Add(ffiles)
            Next

            fnPrivateFilein = pIn.FullFileName


            ' For a shapefile the remembered dialog path is the full file name; for other types it
            ' is the file's folder.
            If pIn.FileType = GeoCore.GeoFileType.Shapefile Then
                AppGlobals.Settings.inputDialogPath = pIn.FullFileName
            Else
                AppGlobals.Settings.inputDialogPath = Path.GetDirectoryName(pIn.FullFileName)
            End If


            Wizardfinish()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try


    End Sub


    Private Sub cmdRem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        '
        ' Remove selected layers
        '
        Dim itemIdx As Integer
        ' Walking backward keeps the indices of unchecked items stable. With items 1 and 2 of four
        ' selected, removing 2 first leaves item 1 at index 1.
        For itemIdx = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(itemIdx) = True Then
                lst2.Items.RemoveAt(itemIdx)
            End If
        Next

        '
        ' Set message
        '
        Wizardfinish()

    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd4.Click
        ' The last item cannot move down; with no selection (-1) nothing moves.
        If Me.lst2.SelectedIndex >= 0 And Me.lst2.SelectedIndex < Me.lst2.Items.Count - 1 Then
            Dim itemTxt = Me.lst2.SelectedItem.ToString
            Dim itemIdx = Me.lst2.SelectedIndex

            ' The item is moved by removing it and re-inserting its text, then reselected so
            ' repeated clicks keep moving the same item.
            Me.lst2.Items.RemoveAt(itemIdx)
            Me.lst2.Items.Insert(itemIdx + 1, itemTxt)
            Me.lst2.SelectedIndex = itemIdx + 1
        End If
    End Sub

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd3.Click
        ' Index 0 cannot move up, and -1 (no selection) fails this test too.
        If Me.lst2.SelectedIndex > 0 Then
            Dim itemTxt = Me.lst2.SelectedItem.ToString
            Dim itemIdx = Me.lst2.SelectedIndex

            ' For example, an item at index 2 is removed and re-inserted at 1, and the selection
            ' follows it to 1.
            Me.lst2.Items.RemoveAt(itemIdx)
            Me.lst2.Items.Insert(itemIdx - 1, itemTxt)
            Me.lst2.SelectedIndex = itemIdx - 1
        End If
    End Sub

    ''' <summary>
    ''' Remove, up and down are enabled while anything is selected and disabled when the selection
    ''' is empty. An empty list disables only the remove button here.
    ''' </summary>
    Private Sub lst2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If Me.lst2.Items.Count > 0 Then
            If Me.lst2.SelectedItems.Count > 0 Then
                Me.cmd1.Enabled = True
                Me.cmd3.Enabled = True
                Me.cmd4.Enabled = True
            Else
                ' empty selection
                Me.cmd1.Enabled = False
                Me.cmd3.Enabled = False
                Me.cmd4.Enabled = False

            End If
        Else
            'empty list
            Me.cmd1.Enabled = False
        End If
        ' Adding or removing layers also changes the Finish state, so it is re-checked on every
        ' selection change.
        Wizardfinish()

    End Sub

End Class
