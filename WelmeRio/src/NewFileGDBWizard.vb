' Wizard form that collects an output folder and a name, then creates a file geodatabase there.
' cmdResult_Click fills txtResult from a folder dialog. Every edit of txtResult or txtOutName
' reruns checkErrors, which enables cmdFinish only when both inputs pass. cmdFinish_Click calls
' CreateFileGDB and reports the outcome through the shared ResultDialog before closing this form.
Imports AlneRix
Imports GeoCore

Public Class NewFileGDBWizard
    ''' <summary>
    ''' Built while the form is constructed, so App.AppContext.Workspace must already be set; the
    ''' constructor loads this page into helpBrowser.
    ''' </summary>
    Dim _dir As String = App.AppContext.Workspace.Info.DirectoryPath + "\template.html"
    Dim _layers As List(Of GeoType)
    Sub New()
        InitializeComponent()
        Dim pUrl As String = "file:///" + _dir + ""
        Me.helpBrowser.Navigate(pUrl)
        Me._layers = New List(Of GeoType)
        labMessage.Text = ""

    End Sub

    ''' <summary>
    ''' Filter predicate given to the folder dialog; it accepts only items whose GeoItem is a file
    ''' geodatabase.
    ''' </summary>
    Private Function IsFileGDBItem(value As GeoCore.Tools.FileItem) As Boolean
        Return value.GeoItem.FileType = GeoFileType.FileGDB
    End Function

    Private Sub cmdResult_Click(sender As Object, e As EventArgs) Handles cmdResult.Click
        Try
            Dim resFile As String
            Dim B As Boolean
            Dim R As GeoFileItem

            Dim sfd = New GeoCore.Tools.ValbeLix
            Dim directory = App.AppGlobals.Settings.outputDialogPath
            sfd.SetPath(directory)
            sfd.Text = "Specify folder"
            sfd.Filter = AddressOf IsFileGDBItem
            R = sfd.SaveToWorkplace
            If R IsNot Nothing Then
                resFile = R.FullFileName
                ' Stores the selection's parent folder so the next dialog opens there.
                App.AppGlobals.Settings.outputDialogPath = IO.Path.GetDirectoryName(R.FullFileName)
                ' The chosen path must be an existing directory; if it is not, the result box is
                ' cleared and validation is left to TextChanged.
                B = IO.Directory.Exists(resFile)
                If Not B Then
                    Dim msgRes = MsgBox("Output folder not specified: " & resFile)
                    Me.txtResult.Text = String.Empty
                    Exit Sub
                End If
            Else
                ' No selection: the result box is set empty, so checkErrors disables Finish.
                resFile = String.Empty
            End If
            Me.txtResult.Text = Trim(resFile)
            ' Calls validation directly, in addition to any TextChanged event raised by the
            ' assignment above.
            Me.checkErrors()
        Catch ex As Exception
            Dim msgRes = MsgBox(ex.Message)
            Me.txtResult.Text = String.Empty
        End Try
    End Sub


    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        Dim app As New CYVOVOOutRun(True, "Creare file gdb")
        Dim folder As String = txtResult.Text
        Dim fName As String = ""
        Dim dfName As String = txtOutName.Text
        Dim resError As Integer
        ' Zero is treated as success; any other value clears ResultStore.ResultPath and reports
        ' errors.
        resError = app.CreateFileGDB(folder, dfName)
        If resError = 0 Then
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Completed"
        Else
            Global.App.ResultStore.ResultPath = ""
            Global.App.AppContext.MainForms.ResultDialog.labRes.Text = "Completed with errors"
        End If
        ' Places the shared result dialog at this form's top-left corner under the same owner,
        ' then closes and disposes the wizard once it returns.
        Global.App.AppContext.MainForms.ResultDialog.StartPosition = FormStartPosition.Manual
        Global.App.AppContext.MainForms.ResultDialog.Left = Me.Left
        Global.App.AppContext.MainForms.ResultDialog.Top = Me.Top

        Global.App.AppContext.MainForms.ResultDialog.Owner = Me.Owner
        Dim rDlg = Global.App.AppContext.MainForms.ResultDialog.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub txtResult_TextChanged(sender As Object, e As EventArgs) Handles txtResult.TextChanged
        checkErrors()
    End Sub

    Private Sub checkErrors()
        Dim rs As String = Me.txtResult.Text


        If Trim(rs).Length = 0 Then
            Me.labMessage.Text = "Not outFolder"
            Me.cmdFinish.Enabled = False

            Exit Sub  ' esce dalla function
        End If
        ' Case-insensitive, so a folder such as C:\data\a.GDB\sub is rejected.
        Dim pos As Integer = rs.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
        If pos >= 0 Then
            Me.labMessage.Text = "The source folder is contained in file gdb"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If

        Dim fOut As String = Me.txtOutName.Text

        If Trim(fOut).Length = 0 Then
            Me.labMessage.Text = "Insert the name of output folder"
            Me.cmdFinish.Enabled = False

            Exit Sub  ' esce dalla function
        End If
        ' A name already ending in .gdb is cut at that point. For example, rs C:\out with fOut
        ' roads.gdb.bak gives C:\out\roads.gdb, and fOut roads gives the same path.
        pos = fOut.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
        Dim resF As String
        If pos >= 0 Then
            resF = rs + IO.Path.DirectorySeparatorChar + Strings.Left(fOut, pos) + ".gdb"

        Else
            resF = rs + IO.Path.DirectorySeparatorChar + fOut + ".gdb"
        End If
        ' Finish stays disabled when the target .gdb folder already exists.
        Dim B As Boolean = IO.Directory.Exists(resF)
        If B Then
            Me.labMessage.Text = "Not outGDB Folder: " & resF & " does not exist in the destination folder"
            Me.cmdFinish.Enabled = False
            Exit Sub
        End If
        Me.labMessage.Text = ""
        Me.cmdFinish.Enabled = True
    End Sub

    Private Sub txtOutName_TextChanged(sender As Object, e As EventArgs) Handles txtOutName.TextChanged
        checkErrors()
    End Sub


End Class
