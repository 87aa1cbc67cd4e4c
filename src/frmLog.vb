Imports System.IO

Public Class frmLog
    ''' <summary>
    ''' Shows today's log, the file clsUtility.WriteToLogFile appends to.
    ''' </summary>
    Private Sub frmLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim filename As String = clsUtility.GetLogFileName()

        Try
            ' A missing file only means nothing was logged today, so it gets a notice; a failed
            ' read, such as a file in use, shows its message instead of escaping the Load handler.
            If File.Exists(filename) Then
                txtLog.Text = File.ReadAllText(filename)
            Else
                txtLog.Text = "There is no log for today."
            End If
        Catch ex As Exception
            txtLog.Text = ex.Message
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
