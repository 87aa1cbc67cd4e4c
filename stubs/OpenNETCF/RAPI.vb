' Stand-in for OpenNETCF.Desktop.Communication.RAPI: instead of talking to a handheld over ActiveSync,
' the device is the folder named by the environment variable OPM_DEVICE, present while that folder exists.
Imports System.IO

Public Class RAPI
    Private blnConnected As Boolean
    Private objActiveSync As ActiveSync

    ' The device's folder on this machine, or Nothing when none is named or it does not exist.
    Friend Shared Function DeviceFolder() As String
        Dim strFolder As String = Environment.GetEnvironmentVariable("OPM_DEVICE")
        If String.IsNullOrEmpty(strFolder) OrElse Not Directory.Exists(strFolder) Then Return Nothing
        Return strFolder
    End Function

    Public ReadOnly Property DevicePresent As Boolean
        Get
            Return DeviceFolder() IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Connected As Boolean
        Get
            Return blnConnected AndAlso DevicePresent
        End Get
    End Property

    ' One ActiveSync per RAPI, so reading it again keeps the same event source.
    Public ReadOnly Property ActiveSync As ActiveSync
        Get
            If objActiveSync Is Nothing Then objActiveSync = New ActiveSync()
            Return objActiveSync
        End Get
    End Property

    Public Sub Connect()
        If Not DevicePresent Then Throw New Exception("No device is connected.")
        blnConnected = True
    End Sub

    Public Sub Disconnect()
        blnConnected = False
    End Sub

    ' A device path such as \My Documents\OrderPicking.sdf is the file under the device's folder.
    Public Function DeviceFileExists(ByVal devicePath As String) As Boolean
        Dim strFolder As String = DeviceFolder()
        Return strFolder IsNot Nothing AndAlso File.Exists(Path.Combine(strFolder, devicePath.Trim().TrimStart("\"c).Replace("\"c, Path.DirectorySeparatorChar)))
    End Function
End Class
