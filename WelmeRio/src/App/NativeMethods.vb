Namespace Global.App
    ''' <summary>
    ''' KeyPress filters of the wizards' number boxes: True means "drop this key" (assigned to
    ''' e.Handled).
    ''' </summary>
    Partial Module NativeMethods
        ''' <summary>
        ''' A decimal number: digits, one decimal point, control keys, and a leading minus sign when
        ''' allowNegative is set.
        ''' </summary>
        Friend Function FilterKeyChar(ByVal box As TextBox, ByVal ch As Char, ByVal allowNegative As Boolean) As Boolean
            If Char.IsControl(ch) OrElse Char.IsDigit(ch) Then Return False
            Dim rest As String = box.Text.Remove(box.SelectionStart, box.SelectionLength)
            Dim point As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If ch.ToString() = point Then Return rest.Contains(point)
            If ch = "-"c AndAlso allowNegative Then Return box.SelectionStart <> 0 OrElse rest.StartsWith("-")
            Return True
        End Function

        ''' <summary>
        ''' A whole number: digits and control keys only.
        ''' </summary>
        Friend Function FilterIntegerKeyChar(ByVal box As TextBox, ByVal ch As Char) As Boolean
            Return Not (Char.IsControl(ch) OrElse Char.IsDigit(ch))
        End Function
    End Module
End Namespace
