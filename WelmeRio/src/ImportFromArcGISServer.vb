' Drives a wizard form that takes a saved server connection, a chosen layer, an optional filter
' expression and extent, and an output path, then hands them to CYVOVOOutRun.ImportRESTLayer.
' Picking a connection shows its endpoint in labEndPoint. Connect queries the layer catalog, keeps
' the id-to-name map and the credentials, and fills the layer combo. Picking a layer loads its
' metadata and fields, and double-clicked fields and operator buttons build the expression at the
' caret. After each step FinishWizard checks connection, layer and output in that order, and it
' enables Finish only when all three are set.
Option Explicit On

Imports System.IO
Imports System.ComponentModel

Imports AlneRix
Imports MelroDor

Imports ogr = OSGeo.OGR
Imports gdal = OSGeo.GDAL

Public Class ImportFromArcGISServer

#Region "Variables"

    ''' <summary>
    ''' The field initializer runs before New, so the help path is fixed at construction. Plain
    ''' string concatenation adds no separators, so DirectoryPath and subDirHelpHtml must carry
    ''' their own.
    ''' </summary>
    Private pathHelpHtml As String = App.AppContext.Workspace.Info.DirectoryPath + AlneRix.CYVOVOOutMetadata.subDirHelpHtml
    ''' <summary>
    ''' Holds the raster and vector geometry kinds, added in the constructor.
    ''' </summary>
    Private _geoTypes As List(Of GeoCore.GeoType)

    ''' <summary>
    ''' Maps a layer id (a numeric string, later parsed with CInt) to its display name. It is
    ''' Nothing until a Connect call returns at least one entry, and cmbLay_SelectedIndexChanged
    ''' does nothing while it is Nothing.
    ''' </summary>
    Private _infoLayer As Dictionary(Of String, String)
    ''' <summary>
    ''' _user, _pass and _endPoint are cleared at the start of every Connect and set only when that
    ''' Connect finds layers. getInfoLayer and ImportRESTLayer both receive these credentials.
    ''' </summary>
    Private _user As String
    Private _pass As String
    Private _endPoint As String

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim path As String = pathHelpHtml + "ImportFromArcGISServer.htm"
        ' The help page is shown in the embedded browser as soon as the form is built.
        helpBrowser.Navigate(path)

        _geoTypes = New List(Of GeoCore.GeoType)
        _geoTypes.Add(GeoCore.GeoType.Raster)
        _geoTypes.Add(GeoCore.GeoType.Vector)

        ' This is cleared before LoadConnections, whose FinishWizard call immediately sets the
        ' first prompt ("Select an Connection...").
        Me.labMessage.Text = ""

        ' Call Functions
        LoadConnections()
    End Sub

    ''' <summary>
    ''' Rebuilds the connection list from the store and resets every piece of layer info. Because
    ''' the combo is emptied, no connection stays selected, so the follow-up FinishWizard disables
    ''' Finish until the user picks one again.
    ''' </summary>
    Friend Sub LoadConnections()

        Me.cmbConnections.Items.Clear()
        Me.labEndPoint.Text = "-"
        ' Also empties the layer combo, field list and expression, so stale details from a
        ' previous connection never remain.
        RefreshInfoLayer()

        Dim connections As List(Of String) = App.ConnectionStore.GetConnectionList(Common.XMLET_FILE_ERSDC)

        ' An exception while listing, including a Nothing list, is swallowed. The combo keeps
        ' whatever was added before the failure.
        Try
            If (connections.Count > 0) Then
                For Each val As String In connections
                    Me.cmbConnections.Items.Add(val)
                Next
            End If
        Catch ex As Exception

        Finally
            ' This runs in Finally so the Finish button state is refreshed even when listing
            ' fails.
            FinishWizard()
        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick a local raster or vector source instead of a server layer. Its feature
    ''' name is appended to the layer combo and selected.
    ''' </summary>
    Private Sub cmdConnection_Click(sender As Object, e As EventArgs)
        Try
            Dim featureName As String
            Dim geoFileItem As GeoCore.GeoFileItem
            Dim myFileDlg As New GeoCore.Tools.ValbeLix

            Dim initPath = App.AppGlobals.Settings.inputDialogPath
            myFileDlg.SetPath(initPath)
            myFileDlg.Filter = AddressOf OnFilterType

            myFileDlg.ShowDialog()
            geoFileItem = myFileDlg.GeoFileItem
            If geoFileItem Is Nothing Then Return

            featureName = geoFileItem.FullFeatureName
            ' For a file geodatabase, the remembered folder is the geodatabase itself. For any
            ' other source it is the folder containing the file, so the next dialog opens in the
            ' same place.
            If (geoFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                App.AppGlobals.Settings.inputDialogPath = geoFileItem.FullFileName
            Else
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
            End If

            Me.cmbLay.Items.Add(featureName)

            ' The item just added is last, so selecting Count - 1 selects it and fires
            ' cmbLay_SelectedIndexChanged.
            Dim index As Integer = Me.cmbLay.Items.Count - 1
            Me.cmbLay.SelectedIndex = index

            FinishWizard()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This is the input dialog filter: only raster or vector items are listed.
    ''' </summary>
    Private Function OnFilterType(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return fileItem.GeoItem.GeoType = GeoCore.GeoType.Raster Or fileItem.GeoItem.GeoType = GeoCore.GeoType.Vector
    End Function
    ''' <summary>
    ''' This is the output dialog filter: only file geodatabases and folders can be chosen as the
    ''' target.
    ''' </summary>
    Private Function OnFilterTypeOutput(ByVal fileItem As GeoCore.Tools.FileItem) As Boolean
        Return fileItem.GeoItem.FileType = GeoCore.GeoFileType.FileGDB Or fileItem.GeoItem.FileType = GeoCore.GeoFileType.Folder
    End Function
    Private Sub cmdOutFile_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        ' ---------------------------------------------------------------------------
        ' Creare un nome di Output Layer di tipo file vettoriale o directory
        ' ---------------------------------------------------------------------------
        Try

            ' An output is chosen only after an input layer is set, because the message returns
            ' early and leaves txtResult unchanged.
            If (cmbLay.Text = String.Empty) Then
                Dim msgresult As MsgBoxResult = MsgBox("Select an input Layer", MsgBoxStyle.OkOnly, "File provider")
                Return
            End If

            Dim path As String
            Dim fileoverw As Boolean
            Dim filexist As Boolean
            Dim geoFileItem As GeoCore.GeoFileItem

            Dim myFileDlg As New GeoCore.Tools.ValbeLix

            Dim initPath = App.AppGlobals.Settings.outputDialogPath
            myFileDlg.SetPath(initPath)
            myFileDlg.Filter = AddressOf OnFilterTypeOutput

            geoFileItem = myFileDlg.Save
            If Not (geoFileItem Is Nothing) Then
                ' Inside a geodatabase, the output is the feature path within it, while the
                ' remembered dialog path is the geodatabase file. Otherwise the output is the file
                ' path and its directory is remembered.
                If (geoFileItem.FileType = GeoCore.GeoFileType.FileGDB) Then
                    path = geoFileItem.FullFeatureName
                    App.AppGlobals.Settings.outputDialogPath = geoFileItem.FullFileName
                Else
                    path = geoFileItem.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(geoFileItem.FullFileName)
                End If

                ' A path rejected by IsValidPath is kept as chosen. A path that passes must also
                ' pass IsLayerFileValid, or it is reported and cleared.
                fileoverw = App.PathValidator.IsValidPath(path, Common.DATA_FORMAT)
                If (fileoverw) Then
                    filexist = App.LayerService.IsLayerFileValid(path)
                    If Not (filexist) Then
                        Dim msgresult As MsgBoxResult = MsgBox("File not exist..." + path)
                        path = String.Empty
                    End If
                End If
            Else
                path = String.Empty
            End If

            ' BuildResultPath is called even when path is empty, for example after a cancelled
            ' dialog, so txtResult always holds its result.
            Dim str As String = App.LayerService.BuildResultPath(path)
            ' Setting the text also raises txtResult_TextChanged, which calls FinishWizard.
            Me.txtResult.Text = str

            FinishWizard()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' A failure clears the output box, which disables Finish through TextChanged.
            Me.txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        ' ---------------------------------------------------------------------------
        ' Additional Parameters
        ' ---------------------------------------------------------------------------
        Dim cyvovoOut As New CYVOVOOutRun(True, "to close ?")

        ' The layer is passed by the combo's display text, not by its numeric id in _infoLayer.
        Dim layerInput As String = Me.cmbLay.Text
        Dim fileOutput As String = Me.txtResult.Text
        ' The endpoint comes from the label set on connection selection, while the credentials
        ' come from the last successful Connect.
        Dim endPointString As String = Me.labEndPoint.Text
        Dim expression As String = Me.txtExpression.Text
        Dim extentsTxt As String = String.Empty
        ' The extent is sent only when all four boxes parse as numbers. For example, 10, 20, 30,
        ' 40 gives "10,20,30,40". If any box is blank or invalid, an empty string is sent.
        If (chkExtents.Checked) Then
            If IsNumeric(txtMinX.Text) And IsNumeric(txtMinY.Text) And IsNumeric(txtMaxX.Text) And IsNumeric(txtMaxY.Text) Then
                extentsTxt = txtMinX.Text + "," + txtMinY.Text + "," + txtMaxX.Text + "," + txtMaxY.Text
            End If
        End If

        Dim result As Integer = cyvovoOut.ImportRESTLayer(endPointString, layerInput, fileOutput, expression, extentsTxt, _user, _pass)

        ' Zero from ImportRESTLayer counts as success, and only then is the output path saved as
        ' the result. Any other value clears ResultPath.
        If (result = 0) Then
            App.ResultStore.SaveResultPath(fileOutput)
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Created"
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = "Error execute..."
        End If

        ' The shared result dialog opens modally at this form's position and with the same owner.
        ' This form closes and is disposed only after the result dialog is dismissed.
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
        FinishWizard()
    End Sub

    ''' <summary>
    ''' Checks prerequisites in a fixed order: connection, then input layer, then a non-blank
    ''' output. The first one missing sets the message and disables Finish. For example, with a
    ''' connection and layer selected but an output of "   ", Trim leaves length 0, so the message
    ''' is "Select an Output File...".
    ''' </summary>
    Private Sub FinishWizard()
        If (Me.cmbConnections.SelectedIndex < 0) Then
            Me.labMessage.Text = "Select an Connection..."
            cmdFinish.Enabled = False
        Else

            If (Me.cmbLay.SelectedIndex < 0) Then
                Me.labMessage.Text = "Select an Input Layer..."
                cmdFinish.Enabled = False
            Else
                Dim pathResult As String = txtResult.Text
                If (Trim(pathResult).Length = 0) Then
                    Me.labMessage.Text = "Select an Output File..."
                    cmdFinish.Enabled = False
                Else
                    Me.labMessage.Text = ""
                    cmdFinish.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection dialog with the database and port fields hidden. After the dialog
    ''' closes, the list is reloaded so a new entry appears, which also clears the current
    ''' selection.
    ''' </summary>
    Private Sub cmdAddConnection_Click(sender As Object, e As EventArgs) Handles cmdAddConnection.Click
        Dim connValue As frmETAddConnection = New frmETAddConnection(Common.XMLET_FILE_ERSDC)

        If Not connValue Is Nothing _
                And Not connValue.IsDisposed Then
            connValue.labDatabase.Visible = False
            connValue.labPort.Visible = False
            connValue.txtDatabase.Visible = False
            connValue.txtPort.Visible = False
            connValue.StartPosition = FormStartPosition.Manual
            connValue.Left = Me.Left
            connValue.Top = Me.Top

            connValue.cmdAddConnection.Text = "Add Connection"
            connValue.ShowDialog()
            connValue.Dispose()
        End If

        LoadConnections()

    End Sub

    Private Sub cmbConnections_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbConnections.SelectedIndexChanged
        Try
            ' Clearing first means changing connection drops the previous layer list. Connect must
            ' be pressed again to repopulate it.
            RefreshInfoLayer()
            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim strConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString

                Dim userConn As String = ""
                Dim passConn As String = ""

                ' The user and password read here are not kept. Only the endpoint is shown.
                Dim endPointConn As String = App.ConnectionStore.GetConnection(Common.XMLET_FILE_ERSDC, strConnection, userConn, passConn, Common.PointConn)

                labEndPoint.Text = endPointConn
            End If
            FinishWizard()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdDeleteConnection_Click(sender As Object, e As EventArgs) Handles cmdDeleteConnection.Click
        Try
            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim connName As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString
                ' The list is reloaded whether or not the store reports a deletion.
                Dim ret As Boolean = App.ConnectionStore.deleteConnection(Common.XMLET_FILE_ERSDC, connName)
                LoadConnections()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdEditConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditConnection.Click
        Try
            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim connName As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString

                Dim user As String = ""
                Dim pass As String = ""
                ' The user and password are read from the store, but the edit dialog receives only
                ' the user. The password box starts empty.
                Dim point As String = App.ConnectionStore.GetConnection(Common.XMLET_FILE_ERSDC, connName, user, pass, Common.PointConn)

                Dim connValue As frmETAddConnection = New frmETAddConnection(Common.XMLET_FILE_ERSDC, connName)

                If Not connValue Is Nothing _
                    And Not connValue.IsDisposed Then
                    connValue.labDatabase.Visible = False
                    connValue.labPort.Visible = False
                    connValue.txtDatabase.Visible = False
                    connValue.txtPort.Visible = False
                    connValue.StartPosition = FormStartPosition.Manual
                    connValue.Left = Me.Left
                    connValue.Top = Me.Top

                    connValue.txtConnectionName.Text = connName
                    connValue.txtEndPoint.Text = point
                    connValue.txtUser.Text = user
                    connValue.txtPassword.Text = ""

                    connValue.cmdAddConnection.Text = "Save Connection"
                    connValue.ShowDialog()
                    connValue.Dispose()
                End If

                LoadConnections()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queries the selected connection's catalog and fills the layer combo with layer names. The
    ''' combo shows the dictionary values, in key order.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConnect.Click
        Try

            ' State is reset before the query, so a failed or empty query leaves no endpoint,
            ' credentials or layer map from an earlier Connect.
            _infoLayer = Nothing
            _endPoint = ""
            _user = ""
            _pass = ""

            If Not (cmbConnections.SelectedIndex < 0) Then
                Dim strConnection As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString

                Dim userConn As String = ""
                Dim passConn As String = ""

                Dim endPointConn As String = App.ConnectionStore.GetConnection(Common.XMLET_FILE_ERSDC, strConnection, userConn, passConn, Common.PointConn)

                ' Test connection
                Dim info As App.ExportSettings = Nothing

                Dim infoKeyValues As Dictionary(Of String, String) = App.LayerCatalog.getAllLayersAndTables(endPointConn, userConn, passConn, info)

                ' The count is shown even when it is zero, but the layers and credentials are
                ' stored only when at least one entry exists.
                If Not (infoKeyValues Is Nothing) Then Me.labNumberLayers.Text = infoKeyValues.Count.ToString

                Me.cmbLay.Items.Clear()
                If Not (infoKeyValues Is Nothing) Then
                    If (infoKeyValues.Count > 0) Then
                        _endPoint = endPointConn
                        _user = userConn
                        _pass = passConn
                        For Each key As String In infoKeyValues.Keys
                            Me.cmbLay.Items.Add(infoKeyValues.Item(key))
                        Next
                        ' The map is assigned after the combo is filled, so clearing and refilling
                        ' the combo here does not trigger metadata lookups.
                        _infoLayer = infoKeyValues
                    End If
                End If
            End If
            FinishWizard()
        Catch ex As Exception
            ' A failed Connect reports the error and leaves Add Connection available.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the id whose name equals the selected text and loads that layer's metadata into the
    ''' labels and its field names into lstFields. Every key is checked, so if two ids share a name,
    ''' each is queried and the last non-null result fills the labels.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

        Try

            If (_infoLayer Is Nothing) Then
                Return
            End If

            Dim layerName As String = Trim(_endPoint)
            Dim layerItemName As String = Me.cmbLay.Items(Me.cmbLay.SelectedIndex).ToString

            For Each val As String In _infoLayer.Keys
                If (layerItemName = _infoLayer.Item(val)) Then
                    ' The dictionary key is converted with CInt. A non-numeric key throws, and the
                    ' exception is swallowed by the empty Catch below.
                    Dim info As App.ExportSettings = App.LayerCatalog.getInfoLayer(layerName, CInt(val), _user, _pass)

                    If Not (info Is Nothing) Then
                        Me.labDescription.Text = info.FilePrefix
                        Me.labCopiright.Text = info.FileSuffix
                        Me.labGeometry.Text = info.Extension
                        Me.labZ.Text = info.Overwrite.ToString
                        Me.labM.Text = info.Compress.ToString

                        Me.labMinX.Text = info.Format.MinX.ToString
                        Me.labMinY.Text = info.Format.MinY.ToString
                        Me.labMaxX.Text = info.Format.MaxX.ToString
                        Me.labMaxY.Text = info.Format.MaxY.ToString

                        Dim fields As Dictionary(Of String, String) = info.ColumnAliases
                        Me.lstFields.Items.Clear()
                        ' Only the keys of ColumnAliases are listed. These become the names
                        ' inserted into the expression.
                        For Each propKey As String In fields.Keys
                            Me.lstFields.Items.Add(propKey)
                        Next

                    End If

                End If
            Next

        Catch ex As Exception

        Finally
            FinishWizard()
        End Try

    End Sub

    ''' <summary>
    ''' A double-click inserts the selected field name, padded with spaces, at the expression caret.
    ''' </summary>
    Private Sub lstFields_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFields.MouseDoubleClick
        Dim field As String = Me.lstFields.Text
        InsStrbox(" " + field + " ")
    End Sub

    Private Sub txtNumberM_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtMinX.KeyPress, txtMinY.KeyPress, txtMaxX.KeyPress, txtMaxY.KeyPress

        Dim objTextBox As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar

        ' When FilterKeyChar returns True, the key is marked handled and the character never
        ' reaches the extent box.
        e.Handled = App.NativeMethods.FilterKeyChar(objTextBox, keyChar, True)

    End Sub

    Private Sub chkExtents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExtents.CheckedChanged
        If (chkExtents.Checked) Then
            Me.txtMinX.Enabled = True
            Me.txtMinY.Enabled = True
            Me.txtMaxX.Enabled = True
            Me.txtMaxY.Enabled = True
        Else
            ' Unchecking clears the boxes as well as disabling them, so a later Finish sends no
            ' extent.
            Me.txtMinX.Text = ""
            Me.txtMinY.Text = ""
            Me.txtMaxX.Text = ""
            Me.txtMaxY.Text = ""
            Me.txtMinX.Enabled = False
            Me.txtMinY.Enabled = False
            Me.txtMaxX.Enabled = False
            Me.txtMaxY.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the metadata labels to "-" and empties the layer list, fields and expression. This is
    ''' shared by connection loading and connection changes.
    ''' </summary>
    Private Sub RefreshInfoLayer()

        Me.labDescription.Text = "-"
        Me.labCopiright.Text = "-"
        Me.labGeometry.Text = "-"
        Me.labZ.Text = "-"
        Me.labM.Text = "-"

        Me.labMinX.Text = "-"
        Me.labMinY.Text = "-"
        Me.labMaxX.Text = "-"
        Me.labMaxY.Text = "-"

        Me.labNumberLayers.Text = "-"
        Me.cmbLay.Items.Clear()

        Me.lstFields.Items.Clear()
        Me.txtExpression.Text = ""

    End Sub

#Region "Operatoris"
    ''' <summary>
    ''' Inserts the clicked button's Tag, padded with a space on each side, into the expression. It
    ''' replaces any selection; otherwise it inserts at the caret. For example, with "ab", the caret
    ''' at 1 and Tag "=", the text becomes "a = b" and the caret moves to 1 + 3 = 4.
    ''' </summary>
    Private Sub operator_Click(sender As Object, e As EventArgs) Handles cmdE.Click, cmdG.Click, cmdGE.Click, cmdL.Click, cmdLE.Click, cmdNE.Click, cmdNOT.Click, cmdAND.Click, cmdOR.Click, cmdLike.Click
        Dim filtStr As String = Me.txtExpression.Text
        Dim currStrStart As Integer = Me.txtExpression.SelectionStart
        Dim currStrStop As Integer = Me.txtExpression.SelectionLength
        Dim currStr As String = " " + CType(sender, Button).Tag.ToString + " "
        Dim filtStrLen As Integer = Len(filtStr)

        Try
            If (filtStrLen = 0) Then
                Me.txtExpression.Text = currStr
            ElseIf (currStrStop = 0) Then

                Dim str1 As String = filtStr.Substring(0, currStrStart)
                Dim str2 As String = filtStr.Substring(currStrStart, filtStrLen - currStrStart)
                Me.txtExpression.Text = str1 + currStr + str2
            ElseIf (currStrStop > 0) Then
                Dim str1 As String = filtStr.Substring(0, currStrStart)
                ' A selection is replaced: "x>y" with start 1 and length 1, clicking "<", gives
                ' "x" + " < " + "y".
                Dim str2 As String = filtStr.Substring(currStrStart + currStrStop, filtStrLen - currStrStart - currStrStop)
                Me.txtExpression.Text = str1 + currStr + str2
            End If
            ' Focus is returned to the box before the caret is placed, so typing can continue
            ' right after the inserted token.
            Dim focused As Boolean = Me.txtExpression.Focus
            Me.txtExpression.SelectionStart = currStrStart + Len(currStr)
            Me.txtExpression.SelectionLength = 0
        Catch ex As Exception
            ' Any failure moves the caret to the start instead of leaving a stale selection.
            Me.txtExpression.SelectionStart = 0
            Me.txtExpression.SelectionLength = 0
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same insert-or-replace steps as operator_Click but takes the text from the caller.
    ''' The caret ends just after the inserted text.
    ''' </summary>
    Private Sub InsStrbox(ByVal newStr As String)
        Dim filtStr As String = Me.txtExpression.Text
        Dim currStrStart As Integer = Me.txtExpression.SelectionStart
        Dim currStrStop As Integer = Me.txtExpression.SelectionLength
        Dim filtStrLen As Integer = Len(filtStr)

        Try
            If (filtStrLen = 0) Then
                Me.txtExpression.Text = newStr
            ElseIf (currStrStop = 0) Then

                Dim str1 As String = filtStr.Substring(0, currStrStart)
                Dim str2 As String = filtStr.Substring(currStrStart, filtStrLen - currStrStart)
                Me.txtExpression.Text = str1 + newStr + str2
            ElseIf (currStrStop > 0) Then
                Dim str1 As String = filtStr.Substring(0, currStrStart)
                Dim str2 As String = filtStr.Substring(currStrStart + currStrStop, filtStrLen - currStrStart - currStrStop)
                Me.txtExpression.Text = str1 + newStr + str2
            End If
            Me.txtExpression.Focus()
            Me.txtExpression.SelectionStart = currStrStart + Len(newStr)
            Me.txtExpression.SelectionLength = 0
        Catch ex As Exception
            Me.txtExpression.SelectionStart = 0
            Me.txtExpression.SelectionLength = 0
        End Try
    End Sub
#End Region

End Class

''' <summary>
''' The named values this wizard reads from Common: its connections are the ArcGIS Server store the
''' connection dialog knows (My.Resources.str09839), saved with the extra value the dialog stores with
''' them (StringTable entry 17426); DATA_FORMAT gives its own name.
''' </summary>
Friend Module Common
    Friend ReadOnly XMLET_FILE_ERSDC As String = My.Resources.str09839
    ''' <summary>
    ''' ReadOnly module fields are evaluated once, on first use of the module, so these values are
    ''' fixed for the rest of the session.
    ''' </summary>
    Friend ReadOnly PointConn As String = Global.App.StringTable.Lookup(17426)
    Friend Const DATA_FORMAT As String = "DATA_FORMAT"
End Module

Namespace Global.AlneRix
    ''' <summary>The help folder of ImportFromArcGISServer's page (its own name).</summary>
    Friend Module CYVOVOOutMetadata
        Friend Const subDirHelpHtml As String = "subDirHelpHtml"
    End Module
End Namespace
