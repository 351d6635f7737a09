Namespace Global.App
    ''' <summary>
    ''' The wizards' message boxes (ClipWizard's warning, EraseWizard's error). The third argument
    ''' (False at both calls) changes nothing.
    ''' </summary>
    Friend Module MessageService
        Friend Sub AddWarning(ByVal message As String, ByVal title As String, ByVal flag As Boolean)
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        Friend Sub FormError(ByVal message As String, ByVal title As String, ByVal flag As Boolean)
            MessageBox.Show(message, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Module
End Namespace
