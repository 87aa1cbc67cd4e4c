' Keeps a tray-resident window that watches a device link through RAPI and ActiveSync and copies
' order data between the device and an accounting file. SyncData runs the steps in order:
' GetAndCreateInvoice reads sales order detail from the device and creates invoices through
' clsQuicken, then frmSendSO fetches sales orders and sends them back to the device. Shared flags
' tie the handlers together. blnIsDeviceConnected follows the connection events, blnIsNeededToSync
' asks for a run, and blnIsWorking stops Timer2, the tray Sync item and the invoice button from
' overlapping. checkSyncTimer only refreshes the status label, from synchronised.
Imports System.IO
Imports OpenNETCF.Desktop.Communication

Public Class frmMainMenu
    ''' <summary>
    ''' Holds the last frmSendSO dialog so it can be disposed before the next one is opened.
    ''' </summary>
    Dim frm As Form
    ''' <summary>
    ''' Created together with the form; Load copies its ActiveSync object into x_Activesync so that
    ''' the Active and Disconnect handlers below get hooked up.
    ''' </summary>
    Public WithEvents x_rapi As New RAPI
    Public WithEvents x_Activesync As ActiveSync
    ''' <summary>
    ''' Latest result popup; it is disposed before a new one replaces it and when the window is
    ''' restored.
    ''' </summary>
    Private FormResult As frmResult

    Private Sub frmMainMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            NotifyIcon1.ContextMenuStrip = ContextMenuStrip1
            ' Starting minimized goes through OnResize, which shows the tray icon and hides the
            ' taskbar button.
            Me.WindowState = FormWindowState.Minimized

            x_Activesync = x_rapi.ActiveSync

            ' Sets the first connection state; any exception during setup counts as no device.
            If x_rapi.DevicePresent = True Then
                blnIsDeviceConnected = True
            Else
                blnIsDeviceConnected = False
            End If
        Catch ex As Exception
            blnIsDeviceConnected = False
        End Try

    End Sub

    Private Sub x_Activesync_Active() Handles x_Activesync.Active
        blnIsDeviceConnected = True
    End Sub

    Private Sub x_Activesync_Disconnect() Handles x_Activesync.Disconnect
        ' A disconnect also asks for a sync, so SyncData on the next Timer2 tick after Active
        ' fires runs the full exchange. Until then SyncData only shows "Device Disconnected".
        blnIsDeviceConnected = False
        blnIsNeededToSync = True
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        ' ShowDialog is modal, so the previous dialog is already closed and only needs disposing.
        If Not frm Is Nothing Then
            frm.Dispose()
        End If

        frm = New frmSendSO
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' The result starts as True and each step runs only if the step before it succeeded. If no
    ''' device is connected, the tray text changes and the result stays True. Exceptions are logged
    ''' and turned into False, so SyncData sees a failure rather than an exception.
    ''' </summary>
    Private Function GetAndCreateInvoice() As Boolean
        'Get and create invoice from mobile device
        GetAndCreateInvoice = True

        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()

        Try
            If blnIsDeviceConnected Then
                If Not SynchFromMobileDeviceData() Then
                    GetAndCreateInvoice = False
                Else
                    WriteToLogFile("Get Data From Device Complete...")
                End If

                ' These percentages go to the tray text only; SyncData sets the label at its own
                ' stages.
                NotifyIcon1.Text = "Synchronizing...Please wait...! [ 15% ]"

                If GetAndCreateInvoice Then
                    Dim clsQb As New clsQuicken
                    GetAndCreateInvoice = clsQb.CreateInvoice()

                End If

                NotifyIcon1.Text = "Synchronizing...Please wait...! [ 35% ]"

                If GetAndCreateInvoice Then

                    NotifyIcon1.Text = "Synchronizing...Please wait...! [ 38% ]"
                    WriteToLogFile("Invoices created successfully !")

                    ' Keeps a single sales order status record: it is updated if one exists and
                    ' inserted otherwise, in both cases with False.
                    If IsSalesOrderStatusExisted() Then
                        UpdateSalesOrderStatus(False)
                        NotifyIcon1.Text = "Synchronizing...Please wait...! [ 39% ]"
                    Else
                        InsertSalesOrderStatus(False)
                        NotifyIcon1.Text = "Synchronizing...Please wait...! [ 40% ]"
                    End If

                Else
                    WriteToLogFile("Failed to create Invoices !")
                End If

            Else
                NotifyIcon1.Text = "Device Disconnected! Please reconnect Devices!"
            End If

        Catch ex As DataException
            WriteToLogFile("GetAndCreateInvoice", ex.Message)
            GetAndCreateInvoice = False
        Catch ex As Exception
            WriteToLogFile("GetAndCreateInvoice", ex.Message)
            GetAndCreateInvoice = False
        Finally
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        End Try

    End Function

    ''' <summary>
    ''' This is the manual version of GetAndCreateInvoice. It shows no progress percentages and
    ''' resets the tray text when it finishes. Like the tray Sync item, it does nothing while a sync
    ''' runs, and blnIsWorking keeps Timer2 from starting one while it runs.
    ''' </summary>
    Private Sub btnGetAndCreateInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAndCreateInvoice.Click
        'Get and create invoice from mobile device
        Dim isOK As Boolean = True
        If blnIsWorking Then Exit Sub
        blnIsWorking = True
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Try
            If blnIsDeviceConnected Then
                If Not SynchFromMobileDeviceData() Then
                    isOK = False
                End If

                If isOK Then
                    Dim clsQb As New clsQuicken
                    isOK = clsQb.CreateInvoice()
                End If

                If isOK Then
                    WriteToLogFile("Invoices created successfully !")

                    NotifyIcon1.Text = "Order Picking Manager"

                    If IsSalesOrderStatusExisted() Then
                        UpdateSalesOrderStatus(False)
                    Else
                        InsertSalesOrderStatus(False)
                    End If

                Else
                    WriteToLogFile("Failed to create Invoices !")

                    NotifyIcon1.Text = "Order Picking Manager"
                End If

            Else
                NotifyIcon1.Text = "Device Disconnected! Please reconnect Devices!"
            End If

        Catch ex As DataException
            WriteToLogFile("GetAndCreateInvoice", ex.Message)
        Catch ex As Exception
            WriteToLogFile("GetAndCreateInvoice", ex.Message)
        Finally
            ' Cleared in Finally so that an exception cannot leave the flag set, which would stop
            ' Timer2 from ever syncing again.
            blnIsWorking = False
            Cursor.Current = Cursors.Default
            Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Wraps SynchFROMMobileSalesOrderDetail. A DataException is thrown again as a new
    ''' DataException with the same message, so GetAndCreateInvoice logs it. Any other exception is
    ''' only logged, and the result stays True.
    ''' </summary>
    Private Function SynchFromMobileDeviceData() As Boolean
        SynchFromMobileDeviceData = True

        Try
            If Not SynchFROMMobileSalesOrderDetail() Then
                SynchFromMobileDeviceData = False
            End If

        Catch ex As DataException
            Throw New DataException(ex.Message)
        Catch ex As Exception
            WriteToLogFile("SynchToMobileDeviceData", ex.Message)
        End Try
    End Function

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Runs every second to refresh the status label. The timer is switched off during the body so
    ''' a slow RAPI call or the message box cannot stack up ticks; it is switched back on at the end,
    ''' after the message box when the run throws.
    ''' </summary>
    Private Sub checkSyncTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkSyncTimer.Tick
        Try
            checkSyncTimer.Enabled = False
            ' For NewConnection and the final branch, the label changes only if RAPI reports a
            ' connection; otherwise the previous text stays.
            If synchronised = connStatus.Connected Then
                lblDeviceStatus.Text = "Device Connected"
            ElseIf synchronised = connStatus.NewConnection Then
                If x_rapi.Connected Then
                    lblDeviceStatus.Text = "Device Connected"
                End If
            ElseIf synchronised = connStatus.JustDisconnected Then
                lblDeviceStatus.Text = "Device Disconnected"
            Else
                ' Copies the ActiveSync object into the field again, which hooks the Active and
                ' Disconnect handlers up to it.
                Me.x_Activesync = x_rapi.ActiveSync
                If x_rapi.Connected Then
                    lblDeviceStatus.Text = "Device Connected"
                End If
            End If
            checkSyncTimer.Enabled = True
        Catch ex As Exception
            ' A blank message is swallowed silently; the timer is restarted either way.
            If ex.Message.Trim.Length > 0 Then
                MsgBox(ex.ToString)
            End If
            checkSyncTimer.Enabled = True
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub DatabaseSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseSettingsToolStripMenuItem.Click
        ' Passing True reopens the database settings from the tray menu.
        CheckFirstTimeRun(True)
    End Sub

    Private Sub QuickBookFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuickBookFileToolStripMenuItem.Click
        Dim openFileDialog1 As New System.Windows.Forms.OpenFileDialog()
        Dim myStream As Stream = Nothing

        Try
            ' Replaces the dialog created in the declaration. Opening the chosen file is used as a
            ' check that it can be read before its path is saved.
            openFileDialog1 = New OpenFileDialog
            openFileDialog1.Filter = "QuickBook Files (*.QBW)|*.qbw"
            openFileDialog1.FilterIndex = 1
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                Cursor.Current = Cursors.WaitCursor

                myStream = openFileDialog1.OpenFile()
                If Not (myStream Is Nothing) Then
                    ' The path is kept in gStrQBFile for this session and saved under
                    ' "QuickBookFilePath" for later runs.
                    gStrQBFile = openFileDialog1.FileName
                    WriteSetting("QuickBookFilePath", gStrQBFile)
                End If

                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            WriteToLogFile("Select QuickBook File", ex.Message)
        Finally
            ' The stream was opened only for the check, so it is closed whether or not saving the
            ' setting succeeded.
            If Not (myStream Is Nothing) Then
                myStream.Close()
            End If
        End Try

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' Minimized means tray only. Restoring brings back the taskbar button and closes any
        ' result popup still open.
        If WindowState = FormWindowState.Minimized Then
            NotifyIcon1.Visible = True
            ShowInTaskbar = False
        Else
            StartPosition = FormStartPosition.CenterScreen
            NotifyIcon1.Visible = False
            ShowInTaskbar = True
            If Not FormResult Is Nothing Then
                FormResult.Dispose()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Releases the RAPI connection to the device and removes the tray icon before the form
    ''' closes. Mono does not add the tray icon to the form's components, so it is disposed here;
    ''' left to its finalizer, it hangs or crashes the program as it exits.
    ''' </summary>
    Private Sub frmMainMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not x_rapi Is Nothing Then
            x_rapi.Disconnect()
        End If
        NotifyIcon1.Dispose()
    End Sub

    ''' <summary>
    ''' Runs only when a device is connected and a sync has been asked for. Progress goes to both
    ''' the tray text and the label at 5, 70, 90 and 95 percent. blnIsNeededToSync is cleared on
    ''' success and on failure, so a failed run is not retried until another disconnect or the tray
    ''' Sync item.
    ''' </summary>
    Private Sub SyncData()
        Dim isOK As Boolean = True


        Try
            If blnIsDeviceConnected Then
                lblDeviceStatus.Text = "Device Connected"
                If blnIsNeededToSync Then
                    ' Set before the first DoEvents. The pumped messages can deliver Timer2 ticks
                    ' or menu clicks, and each of them checks this flag.
                    blnIsWorking = True

                    WriteToLogFile("++++++++++++++++ Start Synchronizing Data Between PC and Device ++++++++++++++++")

                    NotifyIcon1.Text = "Synchronizing...Please wait...! [ 5% ]"
                    lblDeviceStatus.Text = "Synchronizing...Please wait...! [ 5% ]"
                    Application.DoEvents()

                    WriteToLogFile("<> Getting Data From Device And Creating Invoices <>")
                    isOK = GetAndCreateInvoice()

                    If isOK Then
                        NotifyIcon1.Text = "This might take a few minutes...! [ 70% ]"
                        lblDeviceStatus.Text = "This might take a few minutes...! [ 70% ]"
                        Application.DoEvents()

                        WriteToLogFile("<> Getting Sales Order From QuickBook <>")
                        ' frmSendSO is created only to call its methods and is never shown; each
                        ' step creates its own instance.
                        Dim clsSendSO As New frmSendSO
                        isOK = clsSendSO.GetSOFromQuickBook()
                    End If

                    If isOK Then
                        NotifyIcon1.Text = "Synchronizing...Please wait...! [ 90% ]"
                        lblDeviceStatus.Text = "Synchronizing...Please wait...! [ 90% ]"
                        Application.DoEvents()

                        WriteToLogFile("<> Sending Sales Order To Mobile Device <>")

                        NotifyIcon1.Text = "Synchronizing...Please wait...! [ 95% ]"
                        Dim clsSendSO As New frmSendSO
                        isOK = clsSendSO.SynchToMobileDeviceData()
                    End If

                    If isOK Then
                        blnIsNeededToSync = False
                        WriteToLogFile("++++++++++++++++ Synchronization Success ++++++++++++++++")
                        ' The same stamp goes to the tray and the label, day first on a 12-hour
                        ' clock with an AM/PM mark; the popup below repeats the tray text.
                        NotifyIcon1.Text = "Last Sync OK: " + Now.ToString("dd/MM/yyyy hh:mm:ss tt")
                        lblDeviceStatus.Text = "Last Sync OK: " + Now.ToString("dd/MM/yyyy hh:mm:ss tt")

                        Application.DoEvents()

                        If Not FormResult Is Nothing Then
                            FormResult.Dispose()
                        End If

                        FormResult = New frmResult(NotifyIcon1.Text)
                        FormResult.Show()
                    Else
                        ' Cleared here as well, so a failed sync waits for a new request instead
                        ' of repeating on every tick.
                        blnIsNeededToSync = False
                        WriteToLogFile("++++++++++++++++ Synchronization Failed ++++++++++++++++")
                        NotifyIcon1.Text = "Last Sync Failed: " + Now.ToString("dd/MM/yyyy hh:mm:ss tt")
                        lblDeviceStatus.Text = "Last Sync Failed: " + Now.ToString("dd/MM/yyyy hh:mm:ss tt")

                        Application.DoEvents()

                        If Not FormResult Is Nothing Then
                            FormResult.Dispose()
                        End If

                        FormResult = New frmResult(NotifyIcon1.Text)
                        FormResult.Show()
                    End If

                    blnIsWorking = False
                End If
            Else
                lblDeviceStatus.Text = "Device Disconnected"
            End If


            ' Enables Timer2 on every path, including calls from the tray Sync item, so a manual
            ' sync also starts polling.
            Timer2.Enabled = True

        Catch ex As Exception
            ' Clears both flags so the next tick is not blocked by a run that stopped halfway.
            WriteToLogFile("++++++++++++++++ Synchronization Failed ++++++++++++++++", ex.Message)
            Timer2.Enabled = True
            blnIsNeededToSync = False
            blnIsWorking = False
        End Try
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Disabled while SyncData pumps messages so that ticks cannot nest. The blnIsWorking check
        ' skips the tick while another sync or the invoice button is running.
        Timer2.Enabled = False

        If Not blnIsWorking Then
            SyncData()
        End If
        Timer2.Enabled = True
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    Private Sub LogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogsToolStripMenuItem.Click
        ' The log viewer is modal, so it can be disposed as soon as it closes.
        Dim frmxLog As New frmLog
        frmxLog.ShowDialog()
        frmxLog.Dispose()
    End Sub

    Private Sub SyncToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncToolStripMenuItem.Click
        ' Asks for a run whatever the flag held before. If something is already running, the
        ' request is left for Timer2, but a SyncData in progress clears it when it finishes.
        blnIsNeededToSync = True
        If Not blnIsWorking Then
            SyncData()
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Restoring goes through OnResize, which hides the tray icon and brings back the taskbar
        ' button.
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    ''' <summary>
    ''' The main menu is closed first: under Mono, Application.Exit closes only the forms in
    ''' Application.OpenForms, and that leaves out this form while it sits in the tray.
    ''' </summary>
    Private Sub TrayExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrayExitToolStripMenuItem.Click
        Me.Close()
        Application.Exit()
    End Sub
End Class
