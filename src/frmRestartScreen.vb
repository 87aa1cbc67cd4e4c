''' <summary>
''' Counts down to an application restart: on load a 100 ms timer starts, and each tick advances the
''' progress bar by one step and, every tenth tick, rewrites the label with the remaining seconds.
''' After the 101st tick the application restarts and the current process exits. The restart button
''' does the same at once, and cancel stops the timer and closes the form.
''' </summary>
Public Class frmRestartScreen
    Dim WithEvents trm As Timer
    Dim intProgress As Integer
    Private Sub frmRestartScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Step = 1
        intProgress = 0
        lblmsg.Text = "Program will restart in 10 seconds"
        trm = New Timer
        ' 100 ticks of 100 ms fill the bar from 0 to Maximum, matching the ten seconds the label
        ' announces.
        trm.Interval = 100
        trm.Enabled = True

    End Sub

    Private Sub trm_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trm.Tick
        ' The timer is off while a tick runs, so ticks cannot overlap; it is re-enabled at the end
        ' unless the process has exited.
        trm.Enabled = False
        intProgress = intProgress + 1
        Me.ProgressBar1.PerformStep()
        Select Case intProgress
            Case Is = 10
                lblmsg.Text = "Program will restart in " & 9 & " seconds"
            Case Is = 20
                lblmsg.Text = "Program will restart in " & 8 & " seconds"
            Case Is = 30
                lblmsg.Text = "Program will restart in " & 7 & " seconds"
            Case Is = 40
                lblmsg.Text = "Program will restart in " & 6 & " seconds"
            Case Is = 50
                lblmsg.Text = "Program will restart in " & 5 & " seconds"
            Case Is = 60
                lblmsg.Text = "Program will restart in " & 4 & " seconds"
            Case Is = 70
                lblmsg.Text = "Program will restart in " & 3 & " seconds"
            Case Is = 80
                lblmsg.Text = "Program will restart in " & 2 & " seconds"
            Case Is = 90
                lblmsg.Text = "Program will restart in " & 1 & " seconds"
            Case Is = 100
                lblmsg.Text = "Program will restart in " & 0 & " seconds"
        End Select
        ' Tick 101 comes one interval after the label shows 0 seconds, so the restart happens
        ' about 10.1 seconds after load.
        If intProgress >= 101 Then
            Application.Restart()
            ' Restart starts a new instance; Exit then ends this process.
            Environment.Exit(0)
        End If
        trm.Enabled = True

    End Sub

    Private Sub btnRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        Application.Restart()
        Environment.Exit(0)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' trm stays Nothing if Load has not run.
        If trm IsNot Nothing Then
            trm.Enabled = False
        End If
        Me.Close()
    End Sub
End Class
