' A wizard form that takes a stream network file and an output location, lets the user pick Shreve
' or Strahler ordering, runs the stream classification call and then shows the shared result
' dialog. The input picker fills txtInputNetwork, and its TextChanged handler runs LoadWorkFiles
' to enable or disable Finish. The output picker needs an input first; it builds the result path
' into txtResult. Finish passes both text boxes and the method string to SDNClassifyStreams. The
' last input and output folders are kept in AppGlobals.Settings between uses.
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class ClassifyStreamWizard
    ''' <summary>
    ''' Built when the field is initialised, from the workspace directory plus a looked-up suffix;
    ''' the constructor wraps it into the help page address.
    ''' </summary>
    Dim helpfile As String = App.AppContext.Workspace.Info.DirectoryPath & StringTable.Lookup(44614)
    ''' <summary>
    ''' Only Polyline is added, in the constructor.
    ''' </summary>
    Private mInputTitle As List(Of GeoType)

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim hp As String = StringTable.Lookup(26263) & helpfile & StringTable.Lookup(81348)
        helpBrowser.Navigate(hp)
        mInputTitle = New List(Of GeoType)
        mInputTitle.Add(GeoType.Polyline)
        ' Cleared here; LoadWorkFiles sets a message later whenever the input is blank.
        labMessage.Text = ""
    End Sub


    Private Function IsPoint(Item As FileItem) As Boolean

        ' True only when the item's geometry type is Point.
        Return Item.GeoItem.GeoType = GeoType.Point

    End Function

    Private Function IsVectorFile(Item As FileItem) As Boolean

        ' Given to the save dialog as its filter, so only file geodatabase and shapefile items are
        ' offered.
        Return Item.GeoItem.FileType = GeoFileType.FileGDB _
          Or Item.GeoItem.FileType = GeoFileType.Shapefile

    End Function

    Private Sub LoadResultDialog(sender As System.Object, e As System.EventArgs) Handles cmdResult.Click

        Try

            ' Without an input network, a warning is shown and txtResult is left unchanged.
            If txtInputNetwork.Text = String.Empty Then
                MsgBox(StringTable.Lookup(80912), vbOKOnly, StringTable.Lookup(10131))
            Else


                Dim Dialog As New ValbeLix
                Dim strFolder As String = AppGlobals.Settings.outputDialogPath
                Dialog.SetPath(strFolder)
                Dialog.Filter = AddressOf IsVectorFile
                Dim fItem As GeoFileItem = Dialog.Save

                Dim fullPathToFile As String
                If fItem IsNot Nothing Then
                    ' Select Case True takes the first case whose condition is true. For a
                    ' geodatabase, the path is the database name joined to the layer name by a
                    ' looked-up separator, and the database itself is remembered as the folder.
                    ' For a shapefile, such as out\net.shp, the folder out is remembered instead.
                    Select Case True
                        Case fItem.FileType = GeoFileType.FileGDB
                            fullPathToFile = fItem.FullFileName & StringTable.Lookup(5310) & fItem.LayerName
                            AppGlobals.Settings.outputDialogPath = fItem.FullFileName
                        Case Else
                            fullPathToFile = fItem.FullFileName
                            AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fItem.FullFileName)
                    End Select

                    Dim shpfl As String = fullPathToFile
                    ' The layer check runs only for a path that passes validation. If the check
                    ' fails, a message is shown and the path is emptied.
                    If PathValidator.IsValidPath(shpfl, StringTable.Lookup(1586)) Then

                        Dim isFileExist As Boolean = LayerService.IsLayerFileValid(fullPathToFile)
                        If Not isFileExist Then

                            Dim res As MsgBoxResult = MsgBox(StringTable.Lookup(45431) & fullPathToFile)
                            fullPathToFile = String.Empty

                        End If
                    End If
                Else
                    fullPathToFile = String.Empty
                End If


                ' A cancelled or rejected choice still reaches BuildResultPath as an empty string.
                ' Its output fills txtResult, and then Finish is re-evaluated.
                Dim s As String = LayerService.BuildResultPath(fullPathToFile)
                txtResult.Text = s
                LoadWorkFiles()

            End If
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)
            ' After any error, the output box is emptied.
            txtResult.Text = String.Empty
        Finally


        End Try
    End Sub

    Private Sub ClassifyNetwork(sender As System.Object, e As System.EventArgs) Handles cmdFinish.Click

        Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, StringTable.Lookup(23134))
        Dim i_strm_network As String = txtInputNetwork.Text
        Dim o_net_order As String = txtResult.Text
        Dim result As Integer
        Dim i_method As String
        ' If neither option is checked, an ArgumentException is thrown, and this handler does not
        ' catch it.
        If opShreve.Checked Then
            i_method = StringTable.Lookup(81265)
        ElseIf opStrahler.Checked Then
            i_method = StringTable.Lookup(81278)
        Else
            Throw New ArgumentException(StringTable.Lookup(81295))
        End If
        ' A return of zero counts as success. Any other value clears ResultStore.ResultPath and
        ' shows the failure text.
        result = outRun.SDNClassifyStreams(i_strm_network, o_net_order, i_method)
        If result = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(19852)
        Else
            ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = StringTable.Lookup(45502)
        End If


        ' The result dialog opens at the wizard's position with the wizard's owner. The wizard
        ' closes only after that modal dialog returns.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Me.Left
        App.AppContext.MainForms.ResultDialog.Top = Me.Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim adsf As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog

        Me.Close()
        Dispose()
    End Sub


    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub lstLayers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub lstModif_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

        LoadWorkFiles()

    End Sub

    ''' <summary>
    ''' Finish depends only on the trimmed input text; the output box is not checked.
    ''' </summary>
    Private Sub LoadWorkFiles()

        'enable/disable controls
        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(80636)
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""

            cmdFinish.Enabled = True
        End If
    End Sub

    Private Sub LoadInputNetworkDialog(sender As System.Object, e As System.EventArgs) Handles cmdInputNetwork.Click

        Try

            Dim strPath As String = AppGlobals.Settings.inputDialogPath

            Dim fd As New System.Windows.Forms.OpenFileDialog With {
                    .Filter = StringTable.Lookup(80821),
                    .DefaultExt = StringTable.Lookup(80880),
                    .CheckPathExists = True,
                    .CheckFileExists = True, .InitialDirectory = strPath,
                    .FilterIndex = 0, .Title = StringTable.Lookup(80887)}
            Dim s As String
            If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
                s = fd.FileName
                ' The chosen file's directory becomes the start folder for the next open.
                AppGlobals.Settings.inputDialogPath = System.IO.Path.GetDirectoryName(fd.FileName)
            Else
                s = String.Empty
            End If

            txtInputNetwork.Text = s
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Emptying the input fires TextChanged, which disables Finish.
            txtInputNetwork.Text = String.Empty
        Finally


        End Try
    End Sub

    Private Sub cmbIntLayer_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        LoadWorkFiles()
    End Sub


    Private Sub txtInputLayer_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInputNetwork.TextChanged
        LoadWorkFiles()
    End Sub

    Private Sub onlyNumbers_KeyPress(sender As Object, e As KeyPressEventArgs)

        Dim tx As TextBox = sender
        Dim sym As Char = e.KeyChar
        ' FilterKeyChar's return value decides whether the key is swallowed.
        e.Handled = NativeMethods.FilterKeyChar(tx, sym, False)

    End Sub

End Class
