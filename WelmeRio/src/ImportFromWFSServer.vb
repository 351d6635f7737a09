' A Windows form that lets the user pick a stored WFS server connection, read its layer list,
' choose layers and an existing output geodatabase folder, and then pass these to an import
' routine. LoadConnections fills the connection combo from ConnectionStore. Picking an entry shows
' its endpoint, and cmdConnect asks LayerCatalog for layers, fills listLay and keeps the
' credentials in fields. RefreshDBOptions runs after each of these changes and decides whether
' Finish is enabled. cmdFinish joins the selected layer names, calls ImportWFSLayers and shows the
' shared result dialog.
Option Strict Off
Option Explicit On

Imports GeoCore
Imports GeoCore.Tools
Imports System.IO
Imports App

Public Class ImportFromWFSServer

    ''' <summary>
    ''' Help folder path, built from the workspace directory plus a resource folder name; the
    ''' constructor uses it to build the help page URL.
    ''' </summary>
    Private strHelp As String

    Private aGeo As List(Of GeoType)
    ''' <summary>A primaryKey/names dictionary referencing vector layers with attributes in database</summary>
    Private vecLayDictDB As Dictionary(Of Integer, String)

    ''' <summary>
    ''' These three fields are cleared at the start of every connect and filled only when the server
    ''' returns at least one layer; cmdFinish passes strUser and strPassword to the import.
    ''' </summary>
    Private curEndPoint As String
    Private strUser As String
    Private strPassword As String

    Sub New()
        ' strHelp is computed before InitializeComponent, but navigation has to wait until after
        ' it, because helpBrowser is created there.
        strHelp = App.AppContext.Workspace.Info.DirectoryPath & My.Resources.strDirName
        InitializeComponent()
        ' The help URL is the file-protocol prefix, then the help folder, then the WFS help page
        ' name.
        Dim strHelpDestinationFile As String = My.Resources.strWFileProt & strHelp & My.Resources.strHTMLFileWFSServer
        helpBrowser.Navigate(strHelpDestinationFile)

        aGeo = New List(Of GeoType)
        aGeo.Add(GeoType.Point)
        aGeo.Add(GeoType.Polygon)

        labMessage.Text = ""

        ' Runs last so that the combo, the labels and listLay already exist.
        LoadConnections()
    End Sub

    ''' <summary>
    ''' Clearing the combo leaves it with no selection, so the RefreshDBOptions call in Finally
    ''' always disables Finish. Any exception raised while filling, including a Nothing list, is
    ''' swallowed, and the Finally block still runs.
    ''' </summary>
    Friend Sub LoadConnections()

        cmbConnections.Items.Clear()
        labEndPoint.Text = My.Resources.str00028

        ClearDBOptions()

        Dim aLis As List(Of String) = ConnectionStore.GetConnectionList(My.Resources.WFSServerRegPath)
        Try
            If aLis.Count > 0 Then
                Dim strItem As String
                For Each strItem In aLis
                    cmbConnections.Items.Add(strItem)
                Next strItem
            End If

        Catch ex As Exception

        Finally
            RefreshDBOptions()
        End Try

    End Sub

    Private Function FilterByGeoType(n As FileItem) As Boolean
        Return (n.GeoItem.GeoType = GeoType.Point) Or (n.GeoItem.GeoType = GeoType.Polygon)
    End Function

    ''' <summary>
    ''' Used as the save dialog filter and accepts only items whose FileType is FileGDB.
    ''' </summary>
    Private Function FilterByFileType(n As FileItem) As Boolean
        Return (n.GeoItem.FileType = GeoFileType.FileGDB) Or (n.GeoItem.FileType = GeoFileType.FileGDB)
    End Function

    ''' <summary>
    ''' Asks for the output geodatabase, and requires a layer selection first. The chosen folder's
    ''' parent is saved as the next dialog start path. If the dialog is cancelled, the output box is
    ''' set to an empty string.
    ''' </summary>
    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click

        Try
            If listLay.SelectedItems.Count = 0 Then
                MsgBox("You have to select layers", MsgBoxStyle.OkOnly, "GeoWizards")
                Return
            End If

            Dim strFile As String
            Dim bFileExt As Boolean

            Dim aDialog As New ValbeLix()

            Dim strPath As String = AppGlobals.Settings.outputDialogPath

            aDialog.SetPath(strPath)
            aDialog.Text = "Save ESRI geodatabase to: "
            aDialog.Filter = AddressOf FilterByFileType
            Dim aItem As GeoFileItem = aDialog.SaveToWorkplace()
            If aItem IsNot Nothing Then
                strFile = aItem.FullFileName
                AppGlobals.Settings.outputDialogPath = Path.GetDirectoryName(aItem.FullFileName)

                ' A file geodatabase is a folder, so the target must already exist as a directory;
                ' otherwise the box is cleared and the method returns.
                bFileExt = Directory.Exists(strFile)
                If Not bFileExt Then
                    MsgBox(My.Resources.str00475 & strFile, MsgBoxStyle.OkOnly)
                    txtResult.Text = String.Empty
                    Return
                End If
            Else
                strFile = String.Empty
            End If

            ' Setting the text raises TextChanged, which runs RefreshDBOptions as well as the
            ' explicit call below.
            txtResult.Text = Trim(strFile)

            RefreshDBOptions()

        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.OkOnly)
            txtResult.Text = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Builds the import request. Layer names come from listLay in index order, each followed by
    ''' ";". For example, selecting "Roads" at index 0 and "Rivers" at index 2 gives
    ''' "Roads;Rivers;". A return value of 0 means success. Any other value clears
    ''' ResultStore.ResultPath and shows the failure text.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click

        Dim gw As New AlneRix.CYVOVOOutRun(True, My.Resources.strLaunchImportWFSService)

        Dim strWorkspace As String
        strWorkspace = txtResult.Text

        Dim strEndPoint As String
        ' The endpoint comes from the label, which follows the current combo selection, while the
        ' credentials are the fields saved by the last connect that returned layers.
        strEndPoint = labEndPoint.Text

        Dim strLayerNames As String
        strLayerNames = String.Empty

        Dim iVal As Integer
        Dim iI As Integer
        For iI = 0 To listLay.Items.Count - 1

            If listLay.SelectedIndices.Contains(iI) Then
                strLayerNames = strLayerNames & listLay.Items(iI).ToString() & ";"
            End If
        Next iI

        iVal = gw.ImportWFSLayers(strEndPoint, strLayerNames, strWorkspace, strUser, strPassword)

        If iVal = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.strLaunchImportWFSService
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.str00147
        End If

        ' The result dialog opens at this form's position and under this form's owner. The form is
        ' then closed and disposed.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Owner()
        App.AppContext.MainForms.ResultDialog.ShowDialog()

        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        RefreshDBOptions()
    End Sub

    ''' <summary>
    ''' Checks run in order: a connection is selected, at least one layer is selected, and the
    ''' output path is not blank. The first check that fails sets the message and disables Finish.
    ''' Because of Trim, a path made only of spaces counts as blank.
    ''' </summary>
    Private Sub RefreshDBOptions()

        If cmbConnections.SelectedIndex < 0 Then
            labMessage.Text = My.Resources.str00414
            cmdFinish.Enabled = False
            Return
        End If

        If listLay.SelectedItems.Count < 1 Then
            labMessage.Text = My.Resources.str00414
            cmdFinish.Enabled = False
            Return
        End If

        Dim strDatabase As String
        strDatabase = txtResult.Text

        If Trim(strDatabase).Length = 0 Then
            labMessage.Text = My.Resources.str00476
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the shared connection dialog with the database and port fields hidden. Afterwards
    ''' LoadConnections runs, which clears the selection, the layer list and the endpoint label.
    ''' </summary>
    Private Sub cmdAddConnection_Click(sender As Object, e As EventArgs) Handles cmdAddConnection.Click

        Dim ConBD As New frmETAddConnection(My.Resources.WFSServerRegPath)

        If Not (ConBD Is Nothing) And ConBD.IsDisposed = False Then
            ConBD.labDatabase.Visible = False
            ConBD.labPort.Visible = False

            ConBD.txtDatabase.Visible = False
            ConBD.txtPort.Visible = False

            ConBD.StartPosition = FormStartPosition.Manual
            ConBD.Left = Left
            ConBD.Top = Top
            ConBD.cmdAddConnection.Text = My.Resources.str00209

            ConBD.ShowDialog()
            ConBD.Dispose()
        End If
        LoadConnections()
    End Sub

    Private Sub cmbConnections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbConnections.SelectedIndexChanged
        Try

            ' Layers listed for the previous connection are removed whenever the selection
            ' changes.
            ClearDBOptions()

            If cmbConnections.SelectedIndex >= 0 Then
                Dim strName As String
                strName = cmbConnections.Items(cmbConnections.SelectedIndex).ToString()
                Dim strEndPoint As String
                Dim strUserTemp As String
                Dim strPassTemp As String
                strUserTemp = ""
                strPassTemp = ""
                ' If the connection has no stored endpoint, the default WFS endpoint is returned;
                ' the user and password read here are discarded.
                strEndPoint = ConnectionStore.GetConnection(My.Resources.WFSServerRegPath, strName, strUserTemp, strPassTemp, My.Resources.strWFSDefaultEndPoint)
                labEndPoint.Text = strEndPoint
            End If
            RefreshDBOptions()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub cmdDeleteConnection_Click(sender As Object, e As EventArgs) Handles cmdDeleteConnection.Click
        Try
            If cmbConnections.SelectedIndex < 0 Then
                Return
            End If
            Dim strConnectionName As String
            strConnectionName = cmbConnections.Items(cmbConnections.SelectedIndex).ToString()
            Dim bDum As Boolean
            ' The result of the delete is not checked, and the list is reloaded either way.
            bDum = ConnectionStore.DeleteConnection(My.Resources.WFSServerRegPath, strConnectionName)
            LoadConnections()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub cmdEditConnection_Click(sender As Object, e As EventArgs) Handles cmdEditConnection.Click
        Try
            If cmbConnections.SelectedIndex < 0 Then
                Return
            End If
            Dim strConnectionName As String
            strConnectionName = cmbConnections.Items(cmbConnections.SelectedIndex).ToString()
            Dim strEndPoint As String

            ' These locals hide the class fields of the same name, so editing a connection does
            ' not change the credentials used by cmdFinish.
            Dim strUser As String
            Dim strPassword As String
            strUser = ""
            strPassword = ""
            strEndPoint = ConnectionStore.GetConnection(My.Resources.WFSServerRegPath, strConnectionName, strUser, strPassword, My.Resources.strWFSDefaultEndPoint)

            Dim ConBD As New frmETAddConnection(My.Resources.WFSServerRegPath, strConnectionName)
            If Not (ConBD Is Nothing) And ConBD.IsDisposed = False Then
                ConBD.labDatabase.Visible = False
                ConBD.labPort.Visible = False

                ConBD.txtDatabase.Visible = False
                ConBD.txtPort.Visible = False

                ConBD.StartPosition = FormStartPosition.Manual
                ConBD.Left = Left
                ConBD.Top = Top
                ConBD.txtConnectionName.Text = strConnectionName
                ConBD.txtEndPoint.Text = strEndPoint
                ConBD.txtUser.Text = strUser
                ' The password box is left empty instead of being filled with the stored password.
                ConBD.txtPassword.Text = ""
                ConBD.cmdAddConnection.Text = My.Resources.str00024
                ConBD.ShowDialog()
                ConBD.Dispose()
            End If
            LoadConnections()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub cmdConnect_Click(sender As Object, e As EventArgs) Handles cmdConnect.Click
        Try
            ' State is reset first, so a failed or empty connect leaves no endpoint, credentials
            ' or dictionary from an earlier server.
            Me.vecLayDictDB = Nothing

            curEndPoint = ""
            strUser = ""
            strPassword = ""

            If cmbConnections.SelectedIndex >= 0 Then

                Dim ConName As String = cmbConnections.Items(cmbConnections.SelectedIndex).ToString()

                Dim sEndPoint As String = ""
                Dim sUser As String = ""
                Dim sPassword As String = ""

                sEndPoint = ConnectionStore.GetConnection(My.Resources.WFSServerRegPath, ConName, sUser, sPassword, My.Resources.strWFSDefaultEndPoint)

                Dim layDict As Dictionary(Of Integer, String) = LayerCatalog.ReturnServerLayersWithAttributes(sEndPoint, sUser, sPassword)

                ClearDBOptions()

                Dim key As Integer
                If Not (layDict Is Nothing) Then
                    ' The count is shown even when it is zero, but credentials and layers are kept
                    ' only when it is greater than zero.
                    labNumberLayers.Text = layDict.Count.ToString()
                    If layDict.Count > 0 Then

                        curEndPoint = sEndPoint
                        strUser = sUser
                        strPassword = sPassword

                        ' Layer names are added in the dictionary's key enumeration order.
                        For Each key In layDict.Keys
                            listLay.Items.Add(layDict(key))
                        Next key

                        vecLayDictDB = layDict
                    End If
                End If
            End If

            RefreshDBOptions()

        Catch ex As Exception
            ' On failure the list is cleared and Finish is recomputed before the message appears,
            ' so the form is left consistent.
            ClearDBOptions()
            RefreshDBOptions()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub listLay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listLay.SelectedIndexChanged
        RefreshDBOptions()
    End Sub

    ''' <summary>
    ''' The cast requires sender to be a TextBox. When FilterKeyChar returns True, the key is marked
    ''' handled and is not entered.
    ''' </summary>
    Private Sub txtResult_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim TextBox As TextBox = DirectCast(sender, TextBox)
        Dim CharAdded = e.KeyChar
        e.Handled = NativeMethods.FilterKeyChar(TextBox, CharAdded, True)
    End Sub

    ''' <summary>
    ''' Resets only the layer count label and listLay. vecLayDictDB and the credential fields are
    ''' left unchanged.
    ''' </summary>
    Private Sub ClearDBOptions()
        labNumberLayers.Text = My.Resources.str00028
        listLay.Items.Clear()
    End Sub

End Class
