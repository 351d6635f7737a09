' Lets the user pick an input network file and a result layer, then runs a sink search on them and
' shows the outcome in a shared result dialog. Both picker buttons remember the chosen location in
' the application settings for the next dialog. The input box's text gates the Finish button
' through setCmdEnabledFlags, which runs on every text change. Finish runs the search, shows the
' result dialog modally, and then closes and disposes the wizard.
Imports System.IO
Imports GeoCore
Imports GeoCore.Tools
Imports AlneRix

Public Class FindSinksWizard
    ''' <summary>
    ''' Workspace directory joined with a looked-up string; the constructor wraps it in a prefix and
    ''' suffix to build the help page address.
    ''' </summary>
    Dim helpfile As String = App.AppContext.Workspace.Info.DirectoryPath & App.StringTable.Lookup(44614)
    Dim listOfGeoTypesToOpen As List(Of GeoType)
    ''' <summary>
    ''' Set to True by cmdFinish_Click just before the result dialog is shown.
    ''' </summary>
    Dim openWizResults As Boolean

#Region " Constructor "

    ''' <summary>
    ''' Clearing labMessage leaves the wizard without a prompt until setCmdEnabledFlags first runs.
    ''' </summary>
    Public Sub New()
        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim uriString As String = App.StringTable.Lookup(26263) & helpfile & App.StringTable.Lookup(83816)
        helpBrowser.Navigate(uriString)
        listOfGeoTypesToOpen = New List(Of GeoType)
        listOfGeoTypesToOpen.Add(GeoType.Polyline)
        labMessage.Text = ""
    End Sub

#End Region

#Region " Filters "

    ''' <summary>
    ''' True only when the item's geo type is Vector.
    ''' </summary>
    Private Function flt_HasLayers(ByVal fi As FileItem) As Boolean
        Return fi.GeoItem.GeoType = GeoType.Vector
    End Function
    ''' <summary>
    ''' Used as the result chooser's filter, so only Shapefile and MapInfo items pass.
    ''' </summary>
    Private Function flt_IsMapFile(ByVal fi As FileItem) As Boolean
        Return fi.GeoItem.FileType = GeoFileType.Shapefile Or fi.GeoItem.FileType = GeoFileType.MapInfo
    End Function

#End Region

    Private Sub cmdResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResult.Click
        Try
            ' A result can only be chosen after an input network is set; otherwise a message box
            ' appears and nothing changes.
            If txtInputNetwork.Text = String.Empty Then
                MsgBox(App.StringTable.Lookup(80912), MsgBoxStyle.OkOnly, App.StringTable.Lookup(10131))
                Exit Sub
            End If
            Dim etChooser1 As New ValbeLix
            Dim Path As String = App.AppGlobals.Settings.outputDialogPath
            etChooser1.SetPath(Path)
            etChooser1.Filter = AddressOf flt_IsMapFile
            ' Save returns Nothing when no layer is chosen, and that leads to an empty result
            ' below.
            Dim selLayer As GeoFileItem = etChooser1.Save
            Dim res1 As String
            If (Not selLayer Is Nothing) Then
                ' A geodatabase result is passed on as "file\layer", and the full file name is
                ' remembered as the next dialog path. Other types keep only the file name and
                ' remember its directory.
                If selLayer.FileType = GeoFileType.FileGDB Then
                    res1 = selLayer.FullFileName & App.AppGlobals.LayerSign & selLayer.LayerName
                    App.AppGlobals.Settings.outputDialogPath = selLayer.FullFileName
                Else
                    res1 = selLayer.FullFileName
                    App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(selLayer.FullFileName)
                End If
                ' The layer check runs only for paths the validator accepts; a rejected path is
                ' passed on unchanged. A path that passes validation but fails the layer check is
                ' reported and cleared.
                If App.PathValidator.IsValidPath(res1, App.StringTable.Lookup(1586)) Then
                    Dim resexist As Boolean = App.LayerService.IsLayerFileValid(res1)
                    If Not resexist Then
                        MsgBox(App.StringTable.Lookup(45431) & res1)
                        res1 = String.Empty
                    End If
                End If
            Else
                res1 = String.Empty
            End If
            ' BuildResultPath also receives an empty string after a cancel or an invalid layer,
            ' and its output always replaces txtResult.
            Dim resultF As String = App.LayerService.BuildResultPath(res1)
            txtResult.Text = resultF
            setCmdEnabledFlags()
        Catch ex As Exception
            MsgBox(ex.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim CYVOVOOut As New CYVOVOOutRun(True, App.StringTable.Lookup(23134))
        Dim inputStreams As String = txtInputNetwork.Text
        Dim outputStreams As String = txtResult.Text
        ' A return of 0 counts as success; any other value clears the stored ResultPath and shows
        ' the failure text.
        Dim intFindSinksResult As Integer = CYVOVOOut.SDNFindSinks(inputStreams, outputStreams)
        If intFindSinksResult = 0 Then
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(19852)
        Else
            App.ResultStore.ResultPath = ""
            App.AppContext.MainForms.ResultDialog.labRes.Text = App.StringTable.Lookup(45502)
        End If
        openWizResults = True
        ' Manual start position makes the dialog open at the wizard's own Left and Top instead of
        ' a default place.
        App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        App.AppContext.MainForms.ResultDialog.Left = Left
        App.AppContext.MainForms.ResultDialog.Top = Top
        App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim dr As DialogResult = App.AppContext.MainForms.ResultDialog.ShowDialog
        ' The wizard closes only after the modal result dialog is dismissed.
        Close()
        Me.Dispose()
    End Sub

#Region "Close buttons"
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
#End Region

    Private Sub txtOutCentroid_Validated(ByVal sender As Object, ByVal e As EventArgs)
        setCmdEnabledFlags()
    End Sub
    Private Sub setCmdEnabledFlags()
        ' Trim makes a whitespace-only input count as empty; the result box is not checked, so
        ' Finish can be enabled with no result chosen.
        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = App.StringTable.Lookup(80636)
            cmdFinish.Enabled = False
            Exit Sub
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If
    End Sub
    Private Sub txtInputNetwork_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtInputNetwork.TextChanged
        setCmdEnabledFlags()
    End Sub
    Private Sub cmdInputNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim oldPath As String = App.AppGlobals.Settings.inputDialogPath

            Using FileOpenDialog As New OpenFileDialog

            Dim extFilter As String = App.StringTable.Lookup(80821)

            ' CheckFileExists makes the dialog accept only an existing file, and the initial
            ' directory is the last input location.
            With FileOpenDialog
                .Filter = extFilter
                .DefaultExt = App.StringTable.Lookup(80880)
                .CheckPathExists = True
                .CheckFileExists = True
                .InitialDirectory = oldPath
                .FilterIndex = 0
                .Title = App.StringTable.Lookup(80887)
            End With
            Dim res1 As String
            If FileOpenDialog.ShowDialog() = DialogResult.OK Then
                res1 = FileOpenDialog.FileName
                ' Only the directory is remembered, so the next dialog opens in the folder of this
                ' file.
                App.AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(FileOpenDialog.FileName)
            Else
                ' Cancelling clears the input, which disables Finish through the TextChanged
                ' handler.
                res1 = String.Empty
            End If
            txtInputNetwork.Text = res1
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub txtInputNetwork_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        setCmdEnabledFlags()
    End Sub

    Private Sub txtNumPos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim numBox As TextBox = CType(sender, TextBox)
        ' The filter's return value becomes Handled; True drops the typed character from the box.
        e.Handled = App.NativeMethods.FilterKeyChar(numBox, e.KeyChar, False)

    End Sub

End Class
