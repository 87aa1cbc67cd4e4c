Imports OrderPickingManager

''' <summary>
''' The public calls that no screen uses: the device helpers, the test data generator and the
''' utility functions.
''' </summary>
Public Class PublicCallTests

    <Fact>
    Public Sub DeviceHelpersReadAndWriteTheDeviceDatabase()
        ' ResetAll leaves a device database at the configured SQL CE connection string, and the
        ' helpers below open it directly.
        TestSupport.ResetAll()
        Assert.True(mdlPrimeworksInterface.checkDatabaseExists(mdlStartUp.gSQLCEConnectionString))
        Assert.True(clsDatabaseFunctions.TestConnection(mdlStartUp.gSQLCEConnectionString))

        ' One connection is opened, shared by executeNonQuery, executeScalar and readTable, and
        ' then closed explicitly, whereas SQLCEExecuteNonQuery takes only the connection string.
        Dim connection As Primeworks.DesktopSqlCe.SqlCeConnection = mdlPrimeworksInterface.openSqlCeConnection(mdlStartUp.gSQLCEConnectionString)
        Assert.True(mdlPrimeworksInterface.executeNonQuery(connection, "INSERT INTO SalesOrder (SalesOrderNo) VALUES ('5001')"))
        ' The scalar comes back as Object, so the count is converted with CLng before the
        ' comparison.
        Assert.Equal(1L, CLng(mdlPrimeworksInterface.executeScalar(connection, "SELECT COUNT(*) FROM SalesOrder")))
        Assert.Equal("5001", mdlPrimeworksInterface.readTable(connection, "SalesOrder").Tables("SalesOrder").Rows(0)("SalesOrderNo"))
        mdlPrimeworksInterface.closeSqlCeConnection(connection)

        mdlPrimeworksInterface.SQLCEExecuteNonQuery(mdlStartUp.gSQLCEConnectionString, "DELETE FROM SalesOrder")
        Assert.Equal(0, TestSupport.DeviceTable("SELECT * FROM SalesOrder").Rows.Count)

        ' Deleting the folder named by OPM_DEVICE removes the device database, so both the
        ' existence check and the connection test must then report False.
        Directory.Delete(Environment.GetEnvironmentVariable("OPM_DEVICE"), True)
        Assert.False(mdlPrimeworksInterface.checkDatabaseExists(mdlStartUp.gSQLCEConnectionString))
        Assert.False(clsDatabaseFunctions.TestConnection(mdlStartUp.gSQLCEConnectionString))
    End Sub

    <Fact>
    Public Sub TestDataShipsFiveOfEveryLine()
        TestSupport.ResetAll()
        Assert.True(clsDatabaseFunctions.InsertSalesOrder("TXN-6001", "6001", "", "", "Customer", "", "", "", "", True))
        Assert.True(clsDatabaseFunctions.InsertSalesOrderItem("BC-1", "Bolt", "8", "", clsDatabaseFunctions.GetSalesOrderID("6001"), "6001", "05/12/2026", "LINE-1", "0", "Bolt"))

        ' The generator sets ShipQty to 5 on the saved line while OrderedQty keeps its original 8,
        ' as read back through the device detail dataset for order 6001.
        Assert.True(clsDatabaseFunctions.GenerateTestDataForGalvavel())

        Dim lines As DataTable = clsDatabaseFunctions.GetDeviceSalesOrderDetailDataset("6001").Tables(0)
        Assert.Equal(1, lines.Rows.Count)
        Assert.Equal("BC-1", lines.Rows(0)("ItemNo"))
        Assert.Equal("5", lines.Rows(0)("ShipQty"))
        Assert.Equal("8", lines.Rows(0)("OrderedQty"))
    End Sub

    <Fact>
    Public Sub UtilityConversionsFollowTheirRules()
        Assert.Equal(42, clsUtility.ConvertToInteger("42"))
        ' Text that is not a whole number, such as "4.5", converts to -1 instead of throwing.
        Assert.Equal(-1, clsUtility.ConvertToInteger("4.5"))
        ' A single quote is doubled so that the text can sit inside a SQL string literal.
        Assert.Equal("it''s", clsUtility.ValidateTextForDatabase("it's"))
        Assert.Equal("Order 1001", mdlEncryption.DESDecryptString(mdlEncryption.DESEncryptString("Order 1001")))
        Dim encrypted As String = mdlEncryption.RSAEncrypt("Order 1001")
        ' For RSA only two things are checked: the encrypted form differs from the plain text, and
        ' it decrypts back to the original.
        Assert.NotEqual("Order 1001", encrypted)
        Assert.Equal("Order 1001", mdlEncryption.RSADecrypt(encrypted))
    End Sub

End Class
