Imports OrderPickingManager

Public Class SyncTests

    <Fact>
    Public Sub TraySyncInvoicesThePickedOrdersAndSendsTheOpenOnesToTheDevice()
        TestSupport.ResetAll()
        Using form As New frmSendSO
            Assert.True(form.GetSOFromQuickBook())
            Assert.True(form.SynchToMobileDeviceData())
        End Using
        TestSupport.DeviceExecute("UPDATE SalesOrderDetail SET ItemActualQty = @p0 WHERE SalesOrderNo = @p1 AND ItemCode = @p2", "6", "1002", "Hinge")

        mdlStartUp.blnIsDeviceConnected = True
        Using menu As New frmMainMenu
            menu.SyncToolStripMenuItem.PerformClick()

            Assert.StartsWith("Last Sync OK: ", menu.lblDeviceStatus.Text)
        End Using

        Assert.Equal("6", TestSupport.CompanyFile.SelectSingleNode("//SalesOrderLineRet[TxnLineID='8-1796378400']/Invoiced").InnerText)
        Assert.Equal(4, TestSupport.DeviceTable("SELECT * FROM SalesOrder").Rows.Count)
        ' The invoiced line is no longer open, so it is not sent again.
        Assert.Equal(0, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail WHERE SalesOrderNo = '1002' AND ItemCode = 'Hinge'").Rows.Count)
        Assert.Equal(10, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail").Rows.Count)
        Assert.Equal(1, TestSupport.ServerTable("SELECT * FROM SalesOrderDetailTransaction WHERE ShipQty = '6'").Rows.Count)
    End Sub

End Class
