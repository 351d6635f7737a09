' Runs a wizard that collects a network file and an optional result layer, then runs a loop check
' on that network and reports the outcome in the shared result dialog. The input comes from a
' standard open dialog. The output comes from a save dialog limited to file geodatabase or
' shapefile items. Each dialog stores its last folder in the application settings for the next
' use. TestNext runs after input or result changes and enables Finish only while the input text is
' not blank. Finish passes both text box values to CYVOVOOutRun, shows the result dialog at the
' wizard's position, then closes the wizard.
Imports AlneRix.CYVOVOOutRun
Imports App
Imports GeoCore
Imports GeoCore.Tools

Public Class CheckForLoopsWizard

    ''' <summary>
    ''' Joins the workspace directory, the sAppOutX text and a fixed page name with no separator
    ''' added here; this is computed once, when the form is created.
    ''' </summary>
    Dim txtHelp As String = AppContext.Workspace.Info.DirectoryPath() & sAppOutX & "ExportSDN.htm"
    ''' <summary>
    ''' The constructor fills this with Polyline as the only entry.
    ''' </summary>
    Dim lstGeoType As List(Of GeoType)

    Public Sub New()
        InitializeComponent()

        Dim fileClass As String = "file:///"
        ' The help browser opens a file URL made of the help path plus a looked-up suffix.
        Dim url As String = fileClass & txtHelp & StringTable.Lookup(81072)
        helpBrowser.Navigate(url)

        lstGeoType = New List(Of GeoType)
        lstGeoType.Add(GeoType.Polyline)

        ' Starts the message line empty until TestNext sets it.
        labMessage.Text = ""
    End Sub

    ''' <summary>
    ''' Accepts only polyline items; nothing in this form passes it to a dialog.
    ''' </summary>
    Private Function FilterInput(ByVal fi As FileItem) As Boolean
        Return (fi.GeoItem.GeoType = GeoType.Polyline)
    End Function



    ''' <summary>
    ''' Given to the save dialog so only file geodatabase or shapefile items can be chosen.
    ''' </summary>
    Private Function FilterOutput(ByVal fi As FileItem) As Boolean
        Return (fi.GeoItem.FileType = GeoFileType.FileGDB) Or (fi.GeoItem.FileType = GeoFileType.Shapefile)
    End Function


    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            ' An output can only be chosen once an input is set; otherwise a message shows and
            ' nothing changes.
            If txtInputNetwork.Text = String.Empty Then
                Dim mb = MsgBox(StringTable.Lookup(80912), MsgBoxStyle.OkOnly, StringTable.Lookup(10131))
                Return
            End If

            Dim outputName As String

            'file choose dialog
            Dim fScript As Tools.ValbeLix = New Tools.ValbeLix
            Dim folder As String = AppGlobals.Settings.outputDialogPath
            fScript.SetPath(folder)
            fScript.Filter = AddressOf FilterOutput
            ' Save returns Nothing on cancel, which leads to an empty output name.
            Dim fi As GeoFileItem = fScript.Save()

            If fi IsNot Nothing Then
                If fi.FileType = GeoFileType.FileGDB Then
                    ' A geodatabase feature class is named as the geodatabase path and the layer
                    ' name joined by the layer separator, and the geodatabase path itself is
                    ' kept as the next start folder.
                    outputName = fi.FullFileName & AppGlobals.LayerSign & fi.LayerName
                    AppGlobals.Settings.outputDialogPath = fi.FullFileName
                Else
                    outputName = fi.FullFileName
                    AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(fi.FullFileName)
                End If

                ' A path that fails validation skips the layer check and passes through unchanged;
                ' a path that fails the layer check is reported and cleared.
                If PathValidator.IsValidPath(outputName, AppGlobals.LayerSign) Then
                    Dim test As Boolean = LayerService.IsLayerFileValid(outputName)
                    If test = False Then
                        Dim mb = MsgBox(StringTable.Lookup(45431) & outputName)
                        outputName = String.Empty
                    End If
                End If
            Else
                outputName = String.Empty
            End If

            ' The result box gets whatever BuildResultPath makes of the name, including an empty
            ' name after a cancel or a failed check.
            Dim res As String = LayerService.BuildResultPath(outputName)
            txtResult.Text = res

            TestNext()
        Catch exc As Exception
            ' On any failure the result is cleared, so no stale path remains.
            Dim mb = MsgBox(exc.Message)
            txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim outRun As AlneRix.CYVOVOOutRun = New AlneRix.CYVOVOOutRun(True, sAppOutX)
        Dim inputNet As String = txtInputNetwork.Text
        Dim inputResults As String = txtResult.Text

        ' A return of 0 shows the success text; any other value shows the single generic failure
        ' text from eh.
        Dim check As Integer = outRun.SDNCheckForLoops(inputNet, inputResults)
        If check = 0 Then
            AppContext.MainForms.ResultDialog.labRes.Text = My.Resources.ResultSDNLoops
        Else
            Dim err As String = ""
            err = eh.GetErrorMessage()
            AppContext.MainForms.ResultDialog.labRes.Text = err
        End If

        ' Placing the result dialog at the wizard's corner and giving it the wizard's owner makes
        ' it appear modally over the same parent; the wizard closes and disposes only after that
        ' dialog is dismissed.
        AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        AppContext.MainForms.ResultDialog.Left = Me.Left
        AppContext.MainForms.ResultDialog.Top = Me.Top
        AppContext.MainForms.ResultDialog.Owner = Me.Owner
        AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub tabWiz_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs)
        TestNext()
    End Sub

    Private Sub cmdInputNetwork_Click(sender As Object, e As EventArgs) Handles cmdInputNetwork.Click
        Try
            Dim startFolder As String = AppGlobals.Settings.inputDialogPath
            Dim OpenFileDialog1 As New OpenFileDialog()
            ' With an empty filter no type list is offered; DefaultExt is appended only when a
            ' name is typed without an extension.
            OpenFileDialog1.Filter = ""
            OpenFileDialog1.DefaultExt = ".shp"
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.InitialDirectory = startFolder
            OpenFileDialog1.FilterIndex = 0
            OpenFileDialog1.Title = "Choose file"

            Dim inputName As String
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                inputName = OpenFileDialog1.FileName
                ' The folder is remembered only on OK.
                AppGlobals.Settings.inputDialogPath = IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
            Else
                inputName = String.Empty
            End If
            ' A cancel clears the input, and the resulting TextChanged event disables Finish.
            txtInputNetwork.Text = inputName

        Catch exc As Exception
            MsgBox(exc.Message)
            txtInputNetwork.Text = String.Empty
        End Try
    End Sub

    Private Sub txtInputNetwork_TextChanged(sender As Object, e As EventArgs) Handles txtInputNetwork.TextChanged
        TestNext()
    End Sub

    Private Sub txtInputNetwork_Leave(sender As Object, e As EventArgs)
        TestNext()
    End Sub

    Private Sub CheckText(sender As Object, e As KeyPressEventArgs)
        Dim com As TextBox = sender
        Dim txt As Char = e.KeyChar
        ' Setting Handled to True drops the key, so FilterKeyChar's result decides whether the
        ' character is typed.
        e.Handled = NativeMethods.FilterKeyChar(com, txt, False)
    End Sub

    Private Sub TestNext()
        ' Whitespace-only input counts as empty; the result path is not checked, so Finish may run
        ' with an empty result.
        If Trim(txtInputNetwork.Text).Length = 0 Then
            labMessage.Text = StringTable.Lookup(80636)
            cmdFinish.Enabled = False
        Else
            labMessage.Text = ""
            cmdFinish.Enabled = True
        End If

    End Sub


End Class

''' <summary>
''' CheckForLoopsWizard's bare names: the run's source name (also the help page's folder part) gives
''' its own name as text, as the hidden strings do; the failure text is the one the other stream
''' network wizards show (StringTable entry 45502).
''' </summary>
Friend Module CheckForLoopsNames
    Friend Const sAppOutX As String = "sAppOutX"
End Module

Friend Module eh
    Friend Function GetErrorMessage() As String
        ' The same text is returned for every nonzero check result.
        Return App.StringTable.Lookup(45502)
    End Function
End Module
