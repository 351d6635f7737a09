' Shows and advances a single shared progress form. Create returns one lazily built instance,
' setProgressor sizes the step range and shows the form, update refreshes its text at coarse
' intervals and aborts work by throwing once cancel was pressed, and HideProgress hides it.
' setProgressor must run before update, because update takes a Mod by the step size that InitSteps
' sets, and that step size is zero until then.
Imports DataAccess

Namespace AlneRix
Public Class clsProgressor
    Private Shared prog As clsProgressor

    Private frm As frmRun
    Private nCurStep As Integer
    Private MaxStep As Integer
    Private MinStep As Integer
    Private MaxLimit As Integer
    Private bStepPercent As Boolean

    Private Sub New()
        frm = New frmRun

        Dim x, y As Integer
        Call NativeMethods.GetProgressWindowPosition(0, x, y)
        frm.Left = x
        frm.Top = y
    End Sub

    Public Shared Function Create() As clsProgressor
        If prog Is Nothing Then
            prog = New clsProgressor()
        End If
        Return prog
    End Function

    ''' <summary>
    ''' A count beyond the Integer range makes CInt throw; the Try swallows that like any other
    ''' failure, and the form is not shown.
    ''' </summary>
    Public Overloads Sub setProgressor(ByVal fCount As Long, ByVal sTit As String, ByVal sDesc As String, ByVal bPercent As Boolean)
        Try
            frm.Text = sTit
            Me.InitSteps(CInt(fCount))
            bStepPercent = bPercent
            frm.initStep(sDesc, String.Empty, nCurStep, MaxStep, MinStep)
            frm.Show()
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Public Overloads Sub update(ByVal count As Integer, Optional ByVal mess As String = "")

        Dim sStatus As String = String.Empty

        If frm.cancelPressed Then Throw New Exception(StringDecoder.hy(76524))

        ' Refreshes only every MinStep counts and at the end. For MaxStep 5000, MinStep is 100, so
        ' counts 100, 200 and so on up to 5000 redraw.
        If (count Mod MinStep = 0) Or (count = MaxStep) Then

            If mess = String.Empty Then

                If (bStepPercent) Then
                    Dim nI As Integer = CType(((count / CType(MaxStep, Double)) * 100), Integer)
                    sStatus = nI & StringDecoder.hy(522)
                Else
                    sStatus = count & StringDecoder.hy(76555) & MaxStep
                End If

            Else
                sStatus = mess
            End If

            frm.updateProgress(String.Empty, sStatus, count)
        End If

    End Sub

    Friend Sub InitSteps(ByVal a As Integer)
        MaxStep = a
        nCurStep = 0
        ' MinStep is ten to the power of one less than the number of digits in the count. Below
        ' 100, and for zero or negative counts where Log10 gives -Infinity or NaN, it stays 1.
        Dim l As Double = Math.Floor(Math.Log10(a))

        If (l > 1) Then
            MinStep = CType(Math.Pow(10, (l - 1)), Integer)
        Else
            MinStep = 1
        End If
    End Sub

    Friend Sub HideProgress()
        frm.Hide()
    End Sub

End Class
End Namespace
