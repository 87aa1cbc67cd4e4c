Imports OrderPickingManager

''' <summary>
''' Tests that call TestSupport.ResetAll start from emptied tables; the others only change a global
''' setting and put it back.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub ConnectToDatabaseChecksTheLogin()
        Assert.True(clsDatabaseFunctions.ConnectToDatabase(mdlStartUp.gConnectionString))
        ' Only the password part of the connection string changes, so a False here comes from the
        ' refused login and not from a malformed string.
        Assert.False(clsDatabaseFunctions.ConnectToDatabase(mdlStartUp.gConnectionString.Replace("Password=OrderPicking1", "Password=Wrong")))
    End Sub

    <Fact>
    Public Sub SavedSalesOrderIsFoundAgain()
        TestSupport.ResetAll()

        ' The apostrophes in the order number and the customer name check that quoted text
        ' survives the insert and the later lookups by that number.
        Assert.True(clsDatabaseFunctions.InsertSalesOrder("TXN-1", "O'Brien 1", "01/12/2026", "02/12/2026", "O'Brien Hardware", "03/12/2026", "04/12/2026", "10.00", "11.00", True))

        Assert.True(clsDatabaseFunctions.IsSalesOrderExisted("O'Brien 1"))
        Assert.False(clsDatabaseFunctions.IsSalesOrderExisted("O'Brien 2"))
        Dim id As Long = clsDatabaseFunctions.GetSalesOrderID("O'Brien 1")
        Assert.True(id > 0)
        ' An order number that was never saved gives an ID of 0 rather than an error.
        Assert.Equal(0L, clsDatabaseFunctions.GetSalesOrderID("O'Brien 2"))
        Assert.Equal("O'Brien Hardware", TestSupport.ServerTable("SELECT SalesOrderCustomerFullName FROM SalesOrder WHERE SalesOrderID = " & id).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SqlErrorIsLoggedAndReportedAsFalse()
        ' The global connection string is swapped and then restored in Finally, so later tests
        ' keep the working catalog even when the assertion fails.
        Dim before As String = mdlStartUp.gConnectionString
        Try
            ' master holds none of the program's tables, so the server answers with an error.
            mdlStartUp.gConnectionString = before.Replace("Initial Catalog=OrderPicking", "Initial Catalog=master")
            Assert.False(clsDatabaseFunctions.InsertSalesOrder("TXN-2", "2002", "", "", "Customer", "", "", "", "", True))
        Finally
            mdlStartUp.gConnectionString = before
        End Try
        ' The failure reaches the caller only as False, so the SQL error is looked for in the text
        ' of today's log.
        Assert.Contains("InsertSalesOrder, SQL Exception", TestSupport.TodaysLog())
    End Sub

    <Fact>
    Public Sub SalesOrderStatusIsInsertedThenUpdated()
        TestSupport.ResetAll()
        ' After ResetAll no status row exists; InsertSalesOrderStatus creates the row that
        ' GetSalesOrderStatus reads back, and UpdateSalesOrderStatus then changes its value from
        ' False to True.
        Assert.False(clsDatabaseFunctions.IsSalesOrderStatusExisted())

        Assert.True(clsDatabaseFunctions.InsertSalesOrderStatus(False))
        Assert.True(clsDatabaseFunctions.IsSalesOrderStatusExisted())
        Assert.False(clsDatabaseFunctions.GetSalesOrderStatus())

        Assert.True(clsDatabaseFunctions.UpdateSalesOrderStatus(True))
        Assert.True(clsDatabaseFunctions.GetSalesOrderStatus())
    End Sub

End Class
