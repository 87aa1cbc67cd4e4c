Imports OrderPickingManager

''' <summary>
''' Each test goes through the main menu, which reads the global flags blnIsDeviceConnected and
''' blnIsWorking.
''' </summary>
Public Class SyncTests

    ''' <summary>
    ''' The open orders on the device, with order 1002's Hinge picked there.
    ''' </summary>
    Private Sub SendTheOrdersAndPickTheHinge()
        ' Lists and saves the open orders from the company file, sends them to the device, and
        ' then marks order 1002's Hinge as picked with 6 directly in the device database.
        TestSupport.ResetAll()
        Using form As New frmSendSO
            Assert.True(form.GetSOFromQuickBook())
            Assert.True(form.SynchToMobileDeviceData())
        End Using
        TestSupport.DeviceExecute("UPDATE SalesOrderDetail SET ItemActualQty = @p0 WHERE SalesOrderNo = @p1 AND ItemCode = @p2", "6", "1002", "Hinge")
    End Sub

    <Fact>
    Public Sub TraySyncInvoicesThePickedOrdersAndSendsTheOpenOnesToTheDevice()
        SendTheOrdersAndPickTheHinge()

        ' The global flag is set so that the menu treats the device as connected.
        mdlStartUp.blnIsDeviceConnected = True
        Using menu As New frmMainMenu
            ' One sync invoices the picked line and sends the still-open orders back to the
            ' device, and its success shows in the status label.
            menu.SyncToolStripMenuItem.PerformClick()

            Assert.StartsWith("Last Sync OK: ", menu.lblDeviceStatus.Text)
        End Using

        Assert.Equal("6", TestSupport.CompanyFile.SelectSingleNode("//SalesOrderLineRet[TxnLineID='8-1796378400']/Invoiced").InnerText)
        Assert.Equal(4, TestSupport.DeviceTable("SELECT * FROM SalesOrder").Rows.Count)
        ' The invoiced line is no longer open, so it is not sent again.
        Assert.Equal(0, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail WHERE SalesOrderNo = '1002' AND ItemCode = 'Hinge'").Rows.Count)
        ' The device ends with ten lines, one fewer than the eleven first sent.
        Assert.Equal(10, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail").Rows.Count)
        ' The picked quantity is recorded once in the transaction table.
        Assert.Equal(1, TestSupport.ServerTable("SELECT * FROM SalesOrderDetailTransaction WHERE ShipQty = '6'").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetFromDeviceWaitsForASyncThatRuns()
        SendTheOrdersAndPickTheHinge()

        mdlStartUp.blnIsDeviceConnected = True
        ' With blnIsWorking set, the Get button meets a sync that is already running; Finally
        ' clears the flag so that later tests are not blocked.
        mdlStartUp.blnIsWorking = True
        Try
            Using menu As New frmMainMenu
                menu.Show()
                menu.btnGetAndCreateInvoice.PerformClick()
            End Using
        Finally
            mdlStartUp.blnIsWorking = False
        End Try

        ' Nothing was pulled: all eleven sent lines stay on the device and no transaction row is
        ' written.
        Assert.Equal(11, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail").Rows.Count)
        Assert.Equal(0, TestSupport.ServerTable("SELECT * FROM SalesOrderDetailTransaction").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetFromDeviceWithNoDeviceAsksForTheDevice()
        TestSupport.ResetAll()
        ' Removing the device folder leaves no device to reach, and the tray icon's text then asks
        ' for a reconnect.
        Directory.Delete(Environment.GetEnvironmentVariable("OPM_DEVICE"), True)

        Using menu As New frmMainMenu
            menu.Show()
            menu.btnGetAndCreateInvoice.PerformClick()

            Assert.Equal("Device Disconnected! Please reconnect Devices!", menu.NotifyIcon1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MinimizedMainMenuIsInTheTrayAndTrayOpenBringsItBack()
        ' The designer minimizes the main menu. Rather than wait on a window manager to minimize a
        ' shown window, the test resizes the unshown form as minimizing resizes it.
        Using menu As New frmMainMenu
            ' A size of 160 by 30 stands for the minimized window; the resize alone must show the
            ' tray icon and take the form off the taskbar.
            menu.Size = New Drawing.Size(160, 30)
            Assert.True(menu.NotifyIcon1.Visible)
            Assert.False(menu.ShowInTaskbar)

            ' The tray's Open item brings the window back to the Normal state.
            menu.OpenToolStripMenuItem.PerformClick()

            Assert.Equal(FormWindowState.Normal, menu.WindowState)
        End Using
    End Sub

End Class
