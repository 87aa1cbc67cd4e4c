Option Strict On
Option Explicit On
Imports OpenNETCF.Desktop.Communication
Imports System.Windows.Forms

Imports System.Configuration
Imports System.IO
Imports System.Reflection


''' <summary>
''' Starts the application and tracks the connection state of an ActiveSync device. Main writes the
''' running executable's folder to a text file in My Documents and ends any other running copies of
''' this program. It then opens the main menu if the configured database connection succeeds. If
''' that fails, it restores backed-up settings and asks for a restart, or, when nothing can be
''' restored, hands over to the database reconfiguration flow. The ActiveSync handlers move the
''' public synchronised field between connStatus values as the device connects and disconnects.
''' </summary>
Module mdlStartUp

    Public WithEvents x_rapi As New RAPI
    Public WithEvents x_Activesync As ActiveSync

    Private blnValid As Boolean = False

    'Synchronisation status of device
    Public synchronised As connStatus = connStatus.ProgramStart
    Public Enum connStatus As Integer
        ProgramStart = 0
        JustDisconnected = 1
        Disconnected = 2
        NewConnection = 3
        Connected = 4
    End Enum

    ''' <summary>
    ''' Read once when the module is first used; a missing key leaves the field Nothing.
    ''' </summary>
    Public gConnectionString As String = ConfigurationManager.AppSettings.Item("ConnectionString")
    Public gSQLCEConnectionString As String = ConfigurationManager.AppSettings.Item("SQLCEConnectionString")
    Public gStrQBFile As String = ConfigurationManager.AppSettings.Item("QuickBookFilePath")
    Public gApplicationFolderName As String = "Order Picking Manager"

    ''' <summary>
    ''' Decrypted at module initialisation, so the configuration file stores only the encrypted
    ''' form.
    ''' </summary>
    Public gStringDBSetupPass As String = mdlEncryption.DESDecryptString(ConfigurationManager.AppSettings.Item("DBSetUpPass"))

    Public blnIsDeviceConnected As Boolean = True
    Public blnIsNeededToSync As Boolean = True
    Public blnIsWorking As Boolean = False

    Private Sub x_Activesync_Active() Handles x_Activesync.Active

        Try
            x_rapi.Connect()
            ' Connecting RAPI first means NewConnection is only set once the connection call has
            ' returned without error.
            synchronised = connStatus.NewConnection

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub

    Private Sub x_Activesync_Disconnect() Handles x_Activesync.Disconnect
        ' A disconnect before any connection keeps ProgramStart, so the startup state is not
        ' reported as a dropped device.
        If synchronised = connStatus.ProgramStart Then
            Return
        Else
            synchronised = connStatus.JustDisconnected
        End If

    End Sub

    Public Sub Main()

        Dim fs As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Order Picking Manager.txt") Then
                File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Order Picking Manager.txt")
            End If

            ' The file holds a single line, the directory containing the running assembly.
            fs = New FileStream(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Order Picking Manager.txt", FileMode.Create)
            sw = New StreamWriter(fs)
            sw.WriteLine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)) 'execuatble path
            sw.Close()
            fs.Close()

        Catch ex As Exception
            If (Not fs Is Nothing) Then
                fs.Close()
            End If

            If (Not sw Is Nothing) Then
                sw.Close()

            End If
        End Try

        Try
            ' Runs before the database check, so only this instance remains whatever path follows.
            KillProcess()
            If clsDatabaseFunctions.ConnectToDatabase(mdlStartUp.gConnectionString) Then
                ' Settings are backed up only after a successful connection, giving RestoreConfig
                ' a working copy if a later start fails.
                clsUtility.BackUpConfig(gApplicationFolderName)

                Application.Run(New frmMainMenu)
            Else
                ' Restored settings take effect only on the next start, hence the restart screen
                ' instead of the main menu.
                If clsUtility.RestoreConfig(gApplicationFolderName) Then
                    MessageBox.Show("Settings Changes Detected. Settings Restored. You must restart program to apply", "Settings Restored", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Application.Run(New frmRestartScreen)
                Else
                    mdlStartUpCheckFirstTimeRun.CheckFirstTimeRun()
                End If
            End If

        Catch ex As Exception
            ' After an unexpected error is shown and logged, Main returns and the program ends.
            MsgBox("Unexpected error has occured. Please contact support", MsgBoxStyle.Critical, "Error")
            clsUtility.WriteToLogFile("MDLStartUp", ex.Message & vbNewLine & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Kills every process with this program's name except the current one, found by comparing Ids;
    ''' for example, starting a second copy closes the one already running.
    ''' </summary>
    Private Sub KillProcess()
        Dim ProcessArray() As Process
        ProcessArray = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)

        For Each ProcessItem As Process In ProcessArray
            If ProcessItem.ProcessName = System.Diagnostics.Process.GetCurrentProcess.ProcessName Then
                If ProcessItem.Id <> System.Diagnostics.Process.GetCurrentProcess.Id Then
                    ProcessItem.Kill()
                End If
            End If
        Next
    End Sub

End Module
