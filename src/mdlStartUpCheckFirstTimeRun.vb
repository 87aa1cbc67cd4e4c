Option Strict On
Option Explicit On
Imports System.Configuration.ConfigurationManager
Imports System.IO.Ports

''' <summary>
''' Asks whether to reconfigure the database settings, either after a failed connection or on
''' request when blnViewOnly is True. Accepting opens the settings form, and a Yes result there
''' leads to the restart screen. If the user declines in the failure case, the process ends. In
''' view-only mode it simply returns. Module fields carry the current form, its dialog result and
''' the prompt text between these steps.
''' </summary>
Module mdlStartUpCheckFirstTimeRun
    Dim frm As Form
    Dim intResult As System.Windows.Forms.DialogResult
    Dim tempArr() As String = Nothing
    Dim strText As String = ""
    Public Sub CheckFirstTimeRun(Optional ByVal blnViewOnly As Boolean = False)
        Try

            ' The failure case explains the likely cause, while view-only mode asks only the
            ' question.
            If Not blnViewOnly = True Then
                strText = "System can not connect to Database Server. Please check your connection. Check your cables. Make sure you are connected to the network. Do you want to re-configure Database Settings now?"
            Else
                strText = "Do you want to re-configure Database Settings now?"
            End If

            frm = New frmDatabaseConnectionLost(strText)
            intResult = frm.ShowDialog()
            If intResult = DialogResult.Yes Then

                frm = New frmDatabaseConnection
                intResult = frm.ShowDialog()
                If intResult = DialogResult.Yes Then
                    MessageBox.Show("Database Settings has been changed. You must restart program to apply", "Database Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Dim restart As New frmRestartScreen
                    restart.ShowDialog()
                    Return
                Else
                    If Not blnViewOnly = True Then
                        MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Kill stops the process at once, so no code after this call runs.
                        Process.GetCurrentProcess.Kill()
                    End If
                End If

            Else
                If Not blnViewOnly = True Then
                    MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Process.GetCurrentProcess.Kill()
                End If
            End If

        Catch ex As Exception
            ' Errors are shown, and the method then returns normally to its caller.
            MessageBox.Show("DB Connection Check: " & ex.Message)
        End Try
    End Sub


End Module
