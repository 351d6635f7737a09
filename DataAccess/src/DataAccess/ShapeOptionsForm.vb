Namespace DataAccess
''' <summary>
''' The engine's settings: temp (result) folder, curve densification tolerance, progress dialog, memory
''' use, closing the main window and debug mode. OK hands them to the engine's own setters
''' (SetTempFolder, SetCurveDensificationTolerance, UseProgressDialog, UseMemoryForTempData,
''' runInDebug), which keep them in the settings file; Cancel leaves them as they were. Opened by
''' CYVOVOOutRun.ShowSettings, which the program's Settings button calls.
''' </summary>
Partial Class ShapeOptionsForm

    Private Sub ShapeOptionsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oSettings As EngineSettings = SettingsAccess.Settings
        txtResult.Text = ralleTra.ETLogs.ET_GetTempPath()
        TextBox1.Text = oSettings.curvesDensificationTolerance.ToString(Globalization.CultureInfo.InvariantCulture)
        TextBox2.Text = Application.StartupPath
        chkProgress.Checked = oSettings.useProgress
        chkUseMemory.Checked = oSettings.useMemory
        chkCloseMain.Checked = oSettings.closeMain
        chkDebugMode.Checked = oSettings.runInDebug
        Button1.Visible = EnvironmentCheckType() IsNot Nothing
    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click
        Using dlg As New FolderBrowserDialog()
            dlg.SelectedPath = txtResult.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtResult.Text = dlg.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' The program's environment check (App.EnvironmentCheckForm, where the install path the add-ins
    ''' read is set), when the engine runs inside the program; Nothing under another host.
    ''' </summary>
    Private Function EnvironmentCheckType() As Type
        Dim oProgram As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        If oProgram Is Nothing Then Return Nothing
        Return oProgram.GetType("App.EnvironmentCheckForm")
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Using frm As Form = CType(Activator.CreateInstance(EnvironmentCheckType()), Form)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' True when the tolerance box holds a number from 1 to 10 (the range the engine keeps);
    ''' otherwise says so.
    ''' </summary>
    Private Function ValidTolerance(ByRef dTol As Double) As Boolean
        If Double.TryParse(TextBox1.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dTol) _
            AndAlso dTol >= 1 AndAlso dTol <= 10 Then Return True
        MsgBox("The curve densification tolerance must be a number from 1 to 10.")
        TextBox1.Focus()
        Return False
    End Function

    Private Sub cmdValidate_Click(sender As Object, e As EventArgs) Handles cmdValidate.Click
        Dim dTol As Double
        If ValidTolerance(dTol) Then MsgBox("The curve densification tolerance " & dTol.ToString(Globalization.CultureInfo.InvariantCulture) & " is valid.")
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim dTol As Double
        If Not ValidTolerance(dTol) Then Return
        ' Each engine setter saves the whole settings object, this choice with it.
        SettingsAccess.Settings.closeMain = chkCloseMain.Checked
        Dim oEngine As New AlneRix.CYVOVOOutRun(False)
        Dim iFailed As Integer = oEngine.SetCurveDensificationTolerance(dTol) + oEngine.UseProgressDialog(chkProgress.Checked) _
            + oEngine.UseMemoryForTempData(chkUseMemory.Checked) + oEngine.runInDebug(chkDebugMode.Checked)
        If txtResult.Text <> ralleTra.ETLogs.ET_GetTempPath() Then iFailed += oEngine.SetTempFolder(txtResult.Text)
        If iFailed > 0 Then
            MsgBox("The settings could not be saved.")
            Return
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
