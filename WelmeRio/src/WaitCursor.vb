''' <summary>
''' Sets every open form to the wait cursor on creation; Dispose restores the default cursor and
''' clears Application.UseWaitCursor, so a Using block restores it even after exceptions.
''' </summary>
Public Class WaitCursor
    Implements IDisposable

    Private _disposed As Boolean = False

    Friend Sub New()
        SetFormsCursor(Cursors.WaitCursor)
    End Sub

    Friend Sub SetFormsCursor(ByVal newCursor As Cursor)
        Dim frm As Form
        For Each frm In Application.OpenForms
            frm.Cursor = newCursor
        Next
    End Sub

    Friend Sub EnableWaitCursor()
        Application.UseWaitCursor = True
    End Sub

    Friend Sub Dispose() Implements IDisposable.Dispose
        SetFormsCursor(Cursors.Default)
        Application.UseWaitCursor = False
    End Sub
End Class
