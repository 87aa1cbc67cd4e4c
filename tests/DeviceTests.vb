Imports OrderPickingManager

''' <summary>
''' Server rows are written through clsDatabaseFunctions and device rows through TestSupport, so
''' each test checks how frmSendSO and the pull move rows between the two stores.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' Saves one order and one line per item code, each line with ordered quantity 4; for example,
    ''' number 3001 with {"Bolt", "Nut"} gives order TXN-3001 with lines BC-Bolt and BC-Nut.
    ''' </summary>
    Private Sub SaveOrderOnServer(ByVal number As String, ByVal itemCodes() As String)
        Assert.True(clsDatabaseFunctions.InsertSalesOrder("TXN-" & number, number, "01/12/2026", "02/12/2026", "Customer " & number, "03/12/2026", "04/12/2026", "10.00", "11.00", True))
        ' Each line row needs the server's ID of the order just saved, so the ID is read back by
        ' number before any line is inserted.
        Dim id As Long = clsDatabaseFunctions.GetSalesOrderID(number)
        For Each code As String In itemCodes
            Assert.True(clsDatabaseFunctions.InsertSalesOrderItem("BC-" & code, code & " description", "4", "", id, number, "05/12/2026 10:00:00 AM", "LINE-" & code, "0", code))
        Next
    End Sub

    <Fact>
    Public Sub SendToDeviceReplacesTheDeviceTablesWithTheServerRows()
        TestSupport.ResetAll()
        ' These rows are already on the device before the send; the later assertions find no 'OLD'
        ' row, which shows that the send replaces the device tables rather than appending to them.
        TestSupport.DeviceExecute("INSERT INTO SalesOrder (SalesOrderNo) VALUES ('OLD')")
        TestSupport.DeviceExecute("INSERT INTO SalesOrderDetail (SalesOrderNo, ItemCode) VALUES ('OLD', 'OLD')")
        SaveOrderOnServer("3001", {"Bolt", "Nut"})
        SaveOrderOnServer("3002", {"Washer"})
        ' The status row is created before the send because the test reads it back as True after
        ' the send.
        clsDatabaseFunctions.InsertSalesOrderStatus(False)

        Using form As New frmSendSO
            Assert.True(form.SynchToMobileDeviceData())
        End Using

        Dim orders As DataTable = TestSupport.DeviceTable("SELECT SalesOrderNo, SalesOrderCustomerFullName, SalesOrderTxnID FROM SalesOrder ORDER BY SalesOrderNo")
        Assert.Equal({"3001", "3002"}, orders.Rows.Cast(Of DataRow).Select(Function(r) r("SalesOrderNo").ToString))
        Assert.Equal("TXN-3002", orders.Rows(1)("SalesOrderTxnID"))
        Dim lines As DataTable = TestSupport.DeviceTable("SELECT SalesOrderNo, ItemNo, ItemCode, ItemQty, SalesOrderID FROM SalesOrderDetail ORDER BY ItemCode")
        Assert.Equal({"Bolt", "Nut", "Washer"}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("ItemCode").ToString))
        Assert.Equal("BC-Bolt", lines.Rows(0)("ItemNo"))
        ' Each device line carries the server's SalesOrderID of its order; both sides go through
        ' CLng so the comparison does not depend on the column types.
        Assert.Equal(CLng(clsDatabaseFunctions.GetSalesOrderID("3002")), CLng(lines.Rows(2)("SalesOrderID")))
        ' A completed send marks the status as waiting for the device's picked quantities.
        Assert.True(clsDatabaseFunctions.GetSalesOrderStatus())
    End Sub

    <Fact>
    Public Sub SendButtonTellsWhenTheDeviceCannotTakeTheOrders()
        TestSupport.ResetAll()
        ' The device link is connected first, so the failure this test provokes comes from the
        ' dropped table.
        mdlStartUp.x_rapi.Connect()
        Dim shown As New List(Of String)
        ' Answers every form that opens during the test: the confirmation titled "Send S.O to
        ' Device" gets its Yes button clicked, with the "&" accelerator stripped from the caption,
        ' and any other form has its title recorded and is closed.
        Dim answer As Action(Of Form) = Sub(f)
                                            If f.Text = "Send S.O to Device" Then
                                                f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                            Else
                                                shown.Add(f.Text)
                                                f.Close()
                                            End If
                                        End Sub

        Using form As New frmSendSO, answering As Timer = TestSupport.AnswerForms(answer)
            form.Show()
            Assert.True(form.GetSOFromQuickBook())
            ' Dropping the device's line table after the orders are saved makes the send fail
            ' partway, so the last form shown must be titled "Error".
            TestSupport.DeviceExecute("DROP TABLE SalesOrderDetail")
            form.btnSendSOToDevice.PerformClick()
        End Using

        Assert.Equal("Error", shown.Last())
    End Sub

    <Fact>
    Public Sub GetFromDeviceStoresThePickedQuantitiesAndEmptiesTheDevice()
        TestSupport.ResetAll()
        SaveOrderOnServer("4001", {"Bolt", "Nut"})
        Using form As New frmSendSO
            Assert.True(form.SynchToMobileDeviceData())
        End Using
        ' Simulates picking on the device: Bolt's actual quantity becomes 3 and Nut is left
        ' unpicked.
        TestSupport.DeviceExecute("UPDATE SalesOrderDetail SET ItemActualQty = @p0 WHERE ItemCode = @p1", "3", "Bolt")

        ' The pull writes a transaction row for each device line, with ShipQty from the picked
        ' quantity and OrderedQty from the original 4. It also writes ItemActualQty back to
        ' SalesOrderDetail and empties both device tables.
        Assert.True(clsDatabaseFunctions.SynchFROMMobileSalesOrderDetail())

        Dim picked As DataTable = TestSupport.ServerTable("SELECT ItemBarcode, ShipQty, OrderedQty, ForSalesOrderNo FROM SalesOrderDetailTransaction ORDER BY ItemBarcode")
        Assert.Equal(2, picked.Rows.Count)
        Assert.Equal("Bolt", picked.Rows(0)("ItemBarcode"))
        Assert.Equal("3", picked.Rows(0)("ShipQty"))
        Assert.Equal("4", picked.Rows(0)("OrderedQty"))
        ' An unpicked line is stored as shipped 0.
        Assert.Equal("0", picked.Rows(1)("ShipQty"))
        Dim lines As DataTable = TestSupport.ServerTable("SELECT ItemCode, ItemActualQty FROM SalesOrderDetail ORDER BY ItemCode")
        Assert.Equal("3", lines.Rows(0)("ItemActualQty"))
        ' Both device tables are empty after a successful pull, which is why the second round
        ' sends the orders again first.
        Assert.Equal(0, TestSupport.DeviceTable("SELECT * FROM SalesOrderDetail").Rows.Count)
        Assert.Equal(0, TestSupport.DeviceTable("SELECT * FROM SalesOrder").Rows.Count)

        ' A second run over the same picked line updates its transaction row instead of adding one.
        Using form As New frmSendSO
            Assert.True(form.SynchToMobileDeviceData())
        End Using
        TestSupport.DeviceExecute("UPDATE SalesOrderDetail SET ItemActualQty = @p0 WHERE ItemCode = @p1", "4", "Bolt")
        Assert.True(clsDatabaseFunctions.SynchFROMMobileSalesOrderDetail())
        picked = TestSupport.ServerTable("SELECT ShipQty FROM SalesOrderDetailTransaction WHERE ItemBarcode = 'Bolt'")
        ' There is still a single Bolt row, now with ShipQty 4, so the repeated line is matched to
        ' its existing transaction row.
        Assert.Equal(1, picked.Rows.Count)
        Assert.Equal("4", picked.Rows(0)("ShipQty"))
    End Sub

End Class
