' Runs a modal-style progress dialog with a description label, a progress text label, a progress
' bar and a cancel flag. A caller can set the public fields before the form shows; the Load
' handler copies them onto the controls. initStep starts a new stage and updateProgress moves the
' bar. Each of them, and the cancel handler, ends with Refresh and DoEvents, so the window
' repaints and a Cancel click gets handled while the caller's loop runs on the UI thread.
' Cancelling only sets cancelPressed and clears the display, so the caller has to poll the flag to
' stop.
Namespace AlneRix
Public Class frmRun
    Public titleText As String 'title frmRun
    Public descriptionText As String 'descriptionText
    Public progressMessage As String 'progressMessage
    Public minRange As Integer 'min range pbar
    Public maxRange As Integer 'max range pbar
    Public stepValue As Integer 'step value
    Public curPosition As Integer 'cur position
    ''' <summary>
    ''' Set True only by the Cancel button and reset to False on Load; callers read it between
    ''' updates to decide whether to stop.
    ''' </summary>
    Public cancelPressed As Boolean

    Private Sub frmRun_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'init title text
            titleText = titleText

            cancelPressed = False
            labDesctiption.Text = descriptionText 'fill descriptionText
            'set pbar
            Me.pBar.Minimum = minRange
            Me.pBar.Maximum = maxRange
            Me.pBar.Step = stepValue
            ' Value is assigned after Minimum and Maximum because a ProgressBar rejects a Value
            ' outside that range.
            Me.pBar.Value = minRange
            'progress message 
            If progressMessage = String.Empty Then
                'progress text auto
                labProgress.Text = curPosition.ToString + " / " + maxRange.ToString + DataAccess.StringDecoder.hy(95829)
            Else
                'progress text in progress message
                labProgress.Text = progressMessage
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the stage settings in the public fields as well as on the controls, so a later
    ''' updateProgress with an empty message can fall back to progressMessage and maxRange.
    ''' </summary>
    Public Sub initStep(ByVal desc As String, ByVal mess As String, _
                        ByVal minR As Integer, ByVal maxR As Integer, ByVal iStep As Integer)
        Try
            'fill params
            descriptionText = desc
            progressMessage = mess
            minRange = minR
            maxRange = maxR
            stepValue = iStep
            ' Each new stage restarts the position at its own minimum.
            curPosition = minRange

            'fill on form
            labDesctiption.Text = desc 'fill descriptionText
            labProgress.Text = mess 'fill progress text

            'set pbar
            Me.pBar.Minimum = minR
            Me.pBar.Maximum = maxR 'max interval
            Me.pBar.Step = iStep
            Me.pBar.Value = minRange

            Me.Refresh()
            ' Processing pending messages here is what lets a Cancel click reach cmdCancel_Click
            ' while the caller's work continues on this thread.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty desc keeps the current description. An empty mess uses the stored progressMessage
    ''' or, when that is empty too, builds "position / max" plus a fixed suffix, so newValue 30 with
    ''' maxRange 100 shows "30 / 100" followed by the suffix.
    ''' </summary>
    Public Sub updateProgress(desc As String, ByVal mess As String, ByVal newValue As Integer)
        Try
            curPosition = newValue
            If desc <> String.Empty Then
                labDesctiption.Text = desc
            End If
            If mess <> String.Empty Then
                labProgress.Text = mess
            Else
                If progressMessage = String.Empty Then
                    'progress text auto
                    labProgress.Text = curPosition.ToString + " / " + maxRange.ToString + DataAccess.StringDecoder.hy(95829)
                Else
                    'progress text in progress message
                    labProgress.Text = progressMessage
                End If
            End If
            ' newValue must lie within the bar's Minimum..Maximum; otherwise the assignment throws
            ' and the Catch skips the refresh that follows.
            pBar.Value = curPosition
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops no work itself; it only raises cancelPressed and resets the bar and labels.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            cancelPressed = True
            curPosition = 0
            labDesctiption.Text = "Cancel processing ..."
            labProgress.Text = String.Empty
            pBar.Value = 0
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
