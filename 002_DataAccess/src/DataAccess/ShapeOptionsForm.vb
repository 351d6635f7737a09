Namespace DataAccess
''' <summary>
''' The engine's settings: temp folder, curve densification tolerance, progress dialog and memory
''' use. OK saves them; Cancel leaves them as they were.
''' </summary>
Partial Class ShapeOptionsForm

    Private Sub ShapeOptionsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oSettings As EngineSettings = SettingsAccess.Settings
        txtResult.Text = ralleTra.ETLogs.ET_GetTempPath()
        TextBox1.Text = oSettings.curvesDensificationTolerance.ToString(Globalization.CultureInfo.InvariantCulture)
        TextBox2.Text = IO.Path.Combine(txtResult.Text, "VelriVan.log")
        chkProgress.Checked = oSettings.useProgress
        chkUseMemory.Checked = oSettings.useMemory
    End Sub

    Private Sub cmdResultShape_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click
        Using dlg As New FolderBrowserDialog()
            dlg.SelectedPath = txtResult.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtResult.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Using frm As New LogForm()
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim oSettings As EngineSettings = SettingsAccess.Settings
        Dim dTol As Double
        If Double.TryParse(TextBox1.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dTol) Then
            oSettings.curvesDensificationTolerance = Math.Max(1, Math.Min(10, dTol))
        End If
        oSettings.useProgress = chkProgress.Checked
        oSettings.useMemory = chkUseMemory.Checked
        Try
            oSettings.Save()
            If txtResult.Text <> ralleTra.ETLogs.ET_GetTempPath() AndAlso IO.Directory.Exists(txtResult.Text) Then
                FolderValidator.ChangeFolder("TempPath", txtResult.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
