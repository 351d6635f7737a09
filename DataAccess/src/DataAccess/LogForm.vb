Namespace DataAccess
''' <summary>
''' Shows the engine's run log (ET_Temp\VelriVan.log); Clear erases it.
''' </summary>
Partial Class LogForm

    Private Sub LogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ShowLogText()
        ' The buttons take the focus, so the log is not shown all selected.
        Me.ActiveControl = cmdClose
    End Sub

    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        ralleTra.ETLogs.ETO_ClearLog()
        ShowLogText()
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub ShowLogText()
        Dim sLog As String = String.Empty
        ralleTra.ETLogs.ETO_ReadLog(sLog)
        logTB.Text = sLog
    End Sub

End Class
End Namespace
