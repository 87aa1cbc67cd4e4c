' Stand-in for OpenNETCF.Desktop.Communication.ActiveSync: instead of ActiveSync's notifications, a
' Windows Forms timer on the UI thread watches the OPM_DEVICE folder and raises Active when it appears
' and Disconnect when it goes.
Imports System.Windows.Forms

Public Class ActiveSync
    Public Event Active()
    Public Event Disconnect()

    Private WithEvents tmrPoll As New Timer With {.Interval = 500, .Enabled = True}
    Private blnPresent As Boolean

    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPoll.Tick
        Dim blnNow As Boolean = RAPI.DeviceFolder() IsNot Nothing
        If blnNow = blnPresent Then Return
        blnPresent = blnNow
        If blnNow Then RaiseEvent Active() Else RaiseEvent Disconnect()
    End Sub
End Class
