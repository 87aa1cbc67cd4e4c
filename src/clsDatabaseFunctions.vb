' Moves sales-order data between a SQL Server database and a SqlCe device database, and supplies
' the per-row queries that this movement uses. Server access goes through ExecuteNonQuery and
' ReturnDataset, and device access goes through SQLCEExecuteNonQuery and the SqlCe connection
' helpers; each call opens and closes its own connection. Syncing to the device empties a device
' table and then fills it from a server query. A successful detail fill sets the server status
' flag that GetSalesOrderStatus reads. Syncing back upserts each device detail row into
' SalesOrderDetailTransaction, keyed by order number and barcode, writes the shipped quantity into
' SalesOrderDetail, and clears the device tables only if every upsert succeeded. All SQL is built
' by joining values with single quotes doubled; most writers log and return False, while the
' existence and lookup readers rethrow.
Imports System.Data.SqlClient
Imports Primeworks.DesktopSqlCe
Imports OrderPickingManager.clsUtility

''' <summary>
''' All members are Shared and hold no state of their own. Every call opens its own connection, so
''' no transaction spans two calls and a sync that fails partway keeps the writes already made.
''' </summary>
Public Class clsDatabaseFunctions
    ''' <summary>
    ''' Succeeds only if Open completes; any exception, including an invalid connection string
    ''' rejected by the constructor, yields False. The Finally block runs even after the Return in
    ''' Catch, so an opened connection is closed on both paths.
    ''' </summary>
    Public Shared Function ConnectToDatabase(ByVal strConnectionString As String) As Boolean
        Dim conn As SqlConnection = Nothing
        Try
            conn = New SqlConnection(strConnectionString)
            conn.Open()
        Catch ex As Exception
            Return False
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Runs cmdText on a new server connection and returns the row count the command reports, e.g.
    ''' 3 after an UPDATE that matched three rows. A SqlException is rethrown as a plain Exception
    ''' whose message starts with "SQL Exception ", so callers cannot catch it by its SqlException
    ''' type. Any other failure is wrapped with the original kept as InnerException.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal connString As String, _
                                    ByVal cmdType As System.Data.CommandType, _
                                    ByVal cmdText As String) As Integer
        ' Create & Open a Connection
        Dim cn As New SqlConnection
        Dim cmd As SqlCommand
        Try
            cn = New SqlConnection(connString)
            cmd = New SqlCommand(cmdText, cn)
            cmd.Connection.Open()

            ' The count is taken before Finally runs, so closing the connection afterwards does
            ' not change the returned value.
            Return cmd.ExecuteNonQuery

        Catch ex As System.Data.SqlClient.SqlException
            Throw New Exception("SQL Exception " & ex.Message)
        Catch ex As Exception
            Throw New Exception("ExecuteNonQuery Function", ex)
        Finally
            If (Not cn Is Nothing) Then
                cn.Close()
            End If
            cmd = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills a new DataSet from strQuery, and callers read the first result set through Tables(0).
    ''' The connection is never opened here because the adapter opens a closed connection for Fill
    ''' and closes it again. Only SqlException is caught, and it is rethrown as a plain Exception
    ''' with just the message; other exceptions pass through unchanged. Finally disposes the adapter
    ''' and closes the connection on both outcomes.
    ''' </summary>
    Public Shared Function ReturnDataset(ByVal strConnectionString As String, ByVal strQuery As String) As System.Data.DataSet
        Dim dbConnection As SqlConnection = Nothing
        Dim dbAdapter As Common.DataAdapter

        Dim objDataset As DataSet = Nothing
        dbAdapter = Nothing

        Try
            dbConnection = New SqlConnection(strConnectionString)
            objDataset = New DataSet

            dbAdapter = New SqlClient.SqlDataAdapter(strQuery, dbConnection)
            dbAdapter.Fill(objDataset)

            Return objDataset

        Catch ex As SqlException
            Throw New Exception(ex.Message)
        Finally
            If Not dbAdapter Is Nothing Then dbAdapter.Dispose()
            If Not dbConnection Is Nothing Then dbConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement on the device database and reports success as a Boolean instead of
    ''' throwing. The result starts True and either handler clears it, logging the message followed
    ''' by the failing query. The row count is discarded, so a DELETE that matched nothing still
    ''' returns True.
    ''' </summary>
    Public Shared Function SQLCEExecuteNonQuery(ByVal strConnectionString As String, ByVal strQuery As String) As Boolean
        Dim dbConnection As SqlCeConnection = Nothing
        Dim dbCommand As SqlCeCommand

        dbCommand = Nothing

        SQLCEExecuteNonQuery = True
        Try

            Dim license As License = New License("Valtatia PTY LTD", _
                                                  "YOUR-LICENSE-KEY")


            dbConnection = New SqlCeConnection(strConnectionString)
            ' The license is attached to the connection before Open, the same order TestConnection
            ' uses.
            dbConnection.License = license
            dbConnection.Open()

            dbCommand = New SqlCeCommand(strQuery, dbConnection)
            dbCommand.ExecuteNonQuery()
        Catch ex As SqlCeException
            SQLCEExecuteNonQuery = False
            WriteToLogFile("SQLCEExecuteNonQuery", ex.Message & " => " & strQuery)
        Catch ex As Exception
            SQLCEExecuteNonQuery = False
            WriteToLogFile("SQLCEExecuteNonQuery", ex.Message & " => " & strQuery)
        Finally
            ' These run on success and on both failure paths, so the device connection is released
            ' even when the statement fails.
            If Not (dbCommand Is Nothing) Then dbCommand.Dispose()
            If Not (dbConnection Is Nothing) Then dbConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if a device connection with the license attached opens; any failure is
    ''' logged and gives False. Finally closes the connection straight away, so nothing stays open
    ''' after the check.
    ''' </summary>
    Public Shared Function TestConnection(ByVal strConnectionString As String) As Boolean
        TestConnection = False
        Dim dbConnection As SqlCeConnection = Nothing
        Dim dbCommand As SqlCeCommand

        dbCommand = Nothing

        Try

            Dim license As License = New License("Valtatia PTY LTD", _
                                                  "YOUR-LICENSE-KEY")

            dbConnection = New SqlCeConnection(strConnectionString)
            dbConnection.License = license
            dbConnection.Open()

            TestConnection = True
        Catch ex As SqlCeException

            WriteToLogFile("TestConnection", ex.Message)
            TestConnection = False
        Catch ex As Exception
            WriteToLogFile("TestConnection", ex.Message)
            TestConnection = False
        Finally
            If Not (dbCommand Is Nothing) Then dbCommand.Dispose()
            If Not (dbConnection Is Nothing) Then dbConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the device SalesOrder table with the server's orders; the delete runs first so the
    ''' fill does not add copies of rows already there. The Booleans from both calls are not read,
    ''' so this returns True unless one of them throws.
    ''' </summary>
    Public Shared Function SynchToMobileSalesOrder() As Boolean
        SynchToMobileSalesOrder = True

        Try
            Dim strQuery As String
            Dim strDeleteQuery As String

            strDeleteQuery = "DELETE FROM SalesOrder"
            SQLCEExecuteNonQuery(gSQLCEConnectionString, strDeleteQuery)

            strQuery = "SELECT SalesOrderID,SalesOrderNo,SalesOrderCustomerFullName,SalesOrderTotalAmount,SalesOrderTxnID FROM SalesOrder"
            FillDeviceDatabase(gConnectionString, gSQLCEConnectionString, "SalesOrder", strQuery)
        Catch ex As Exception
            SynchToMobileSalesOrder = False
            WriteToLogFile("SynchToMobileSalesOrder", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the device SalesOrderDetail table in the same way but returns the fill result. Only
    ''' when the fill reports success is the server's IsGetDataFromDeviceRequired flag set to True,
    ''' which marks the detail rows for SynchFROMMobileSalesOrderDetail to bring back. The flag
    ''' update's own result is not checked.
    ''' </summary>
    Public Shared Function SynchToMobileSalesOrderDetail() As Boolean
        SynchToMobileSalesOrderDetail = True

        Try
            Dim strQuery As String
            Dim strDeleteQuery As String

            strDeleteQuery = "DELETE FROM SalesOrderDetail"
            ' The delete's result is not checked, so if it fails and logs, the fill still runs
            ' against whatever device rows remain.
            SQLCEExecuteNonQuery(gSQLCEConnectionString, strDeleteQuery)

            strQuery = "SELECT SalesOrderDetailID,SalesOrderNo,SalesOrderID,ItemNo,ItemCode,ItemDescription,ItemQty,ItemActualQty,DateStamp,ItemInvoicedQty FROM SalesOrderDetail"
            SynchToMobileSalesOrderDetail = FillDeviceDatabase(gConnectionString, gSQLCEConnectionString, "SalesOrderDetail", strQuery)
            If SynchToMobileSalesOrderDetail = True Then
                UpdateSalesOrderStatus(True)
            End If

        Catch ex As Exception
            SynchToMobileSalesOrderDetail = False
            WriteToLogFile("SynchToMobileSalesOrderDetail", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the server's SalesOrderDetailTransaction table from the server's own SalesOrderDetail
    ''' rows as if every item had shipped with quantity "5", and writes "5" into ItemActualQty. Each
    ''' row is updated if a transaction row with the same order number and barcode exists, and
    ''' inserted otherwise. Returns True only when at least one row was processed and no insert or
    ''' update failed.
    ''' </summary>
    Public Shared Function GenerateTestDataForGalvavel() As Boolean
        Dim blnValue As Boolean = False
        Dim strQuery As String = "Select SalesOrderID, DateStamp as TransactionDate, ItemNo as ItemBarcode, ItemQty as OrderedQty, ItemActualQty as ShipQty, SalesOrderNo, ItemDescription as ItemDesc, ItemInvoicedQty FROM SalesOrderDetail"
        Dim dsDataDetail As DataSet = Nothing

        Dim result As Boolean = True

        Try

            dsDataDetail = ReturnDataset(gConnectionString, strQuery)
            ' A DBNull in any converted column makes CStr or CLng throw, and the general handler
            ' below turns that into a message box and False.
            For Each dr As DataRow In dsDataDetail.Tables(0).Rows
                If IsSalesOrderTransactionDetailExisted(CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemBarcode"))) Then
                    ' On a failed write the loop stops at once, so later rows and this row's
                    ' SalesOrderDetail update are skipped, while rows already processed keep their
                    ' writes.
                    If Not UpdatedSalesOrderTransactionDetail(CStr(dr.Item("TransactionDate")), CStr(dr.Item("ItemBarcode")), CStr(dr.Item("OrderedQty")), "5", CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemDesc")), CStr(dr.Item("ItemInvoicedQty"))) Then result = False : Exit For
                Else
                    If Not InsertSalesOrderTransactionDetail(CLng(dr.Item("SalesOrderID")), CStr(dr.Item("TransactionDate")), CStr(dr.Item("ItemBarcode")), CStr(dr.Item("OrderedQty")), "5", CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemDesc")), CStr(dr.Item("ItemInvoicedQty"))) Then result = False : Exit For
                End If

                ' Its result is not checked, so a failed detail update does not change the
                ' returned value.
                UpdatedSalesOrderDetail(CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemBarcode")), "5")
                ' Records that at least one row got through; the empty-table check below depends
                ' on it.
                blnValue = True
            Next

            ' An empty detail table reaches this throw, and the DataException handler passes it on
            ' to the caller. A failed first row returns False below instead.
            If Not blnValue And result Then Throw New DataException("There is no data")
            ' A failure overrides earlier success. For example, with three rows where the second
            ' insert fails, blnValue is True from the first row and result is False, so the method
            ' returns False.
            If result Then

            Else
                blnValue = False
            End If
        Catch ex As DataException
            ' The DataException is rethrown with only its message, so the caller gets a new
            ' DataException without the original stack trace; Finally still runs.
            Throw New DataException(ex.Message)
        Catch ex As Exception
            ' Any other failure is shown in a message box instead of being logged, and the method
            ' returns False.
            MessageBox.Show("Error GenerateTestDataForGalvavel " & ex.Message)
            blnValue = False
        Finally
            dsDataDetail = Nothing
        End Try

        Return blnValue
    End Function


    ''' <summary>
    ''' Brings picking results back from the device. It reads every device SalesOrderDetail row and
    ''' upserts it into the server's SalesOrderDetailTransaction, keyed by order number and ItemCode
    ''' (aliased as ItemBarcode), then copies its ShipQty into the matching server SalesOrderDetail
    ''' row. The device tables are emptied only when every upsert succeeds, so a failed run leaves
    ''' the device data in place for another attempt.
    ''' </summary>
    Public Shared Function SynchFROMMobileSalesOrderDetail() As Boolean
        Dim result As Boolean = True

        Dim strConnect As String = gSQLCEConnectionString

        Dim cn As Primeworks.DesktopSqlCe.SqlCeConnection = Nothing

        ' The aliases give device columns the transaction table's names, so the loop reads the
        ' same column names that the test-data generator reads from its server query.
        Dim strQuery As String = "Select SalesOrderDetailID as SalesOrderDetailTransactionID, SalesOrderID, DateStamp as TransactionDate, ItemCode as ItemBarcode, ItemQty as OrderedQty, ItemActualQty as ShipQty, SalesOrderNo, ItemDescription as ItemDesc, ItemInvoicedQty FROM SalesOrderDetail"

        Dim dsDataDetail As DataSet = Nothing

        SynchFROMMobileSalesOrderDetail = True
        Try


            cn = openSqlCeConnection(strConnect)

            dsDataDetail = mdlPrimeworksInterface.returnDataset(cn, strQuery)


            ' An empty device table skips the loop and leaves result True, so both device tables
            ' are cleared and the method returns True.
            For Each dr As DataRow In dsDataDetail.Tables(0).Rows
                If IsSalesOrderTransactionDetailExisted(CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemBarcode"))) Then
                    ' A failed upsert sets both flags and ends the loop, so later rows are not
                    ' sent and the device tables are kept.
                    If Not UpdatedSalesOrderTransactionDetail(CStr(dr.Item("TransactionDate")), CStr(dr.Item("ItemBarcode")), CStr(dr.Item("OrderedQty")), CStr(dr.Item("ShipQty")), CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemDesc")), CStr(dr.Item("ItemInvoicedQty"))) Then result = False : SynchFROMMobileSalesOrderDetail = False : Exit For
                Else
                    If Not InsertSalesOrderTransactionDetail(CLng(dr.Item("SalesOrderID")), CStr(dr.Item("TransactionDate")), CStr(dr.Item("ItemBarcode")), CStr(dr.Item("OrderedQty")), CStr(dr.Item("ShipQty")), CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemDesc")), CStr(dr.Item("ItemInvoicedQty"))) Then result = False : SynchFROMMobileSalesOrderDetail = False : Exit For
                End If

                ' A failed ItemActualQty update makes the method return False, but it does not
                ' stop the loop or block the clearing below, because result is left unchanged.
                If Not UpdatedSalesOrderDetail(CStr(dr.Item("SalesOrderNo")), CStr(dr.Item("ItemBarcode")), CStr(dr.Item("ShipQty"))) Then

                    SynchFROMMobileSalesOrderDetail = False

                End If
            Next

            If result = True Then
                ' Detail rows are cleared before the header table, both through the same open
                ' connection.
                clearTable(cn, "SalesOrderDetail")
                clearTable(cn, "SalesOrder")
            Else
                SynchFROMMobileSalesOrderDetail = False
            End If
            ' Reached only on the normal path; after an exception, the Dispose in Finally releases
            ' the connection instead.
            closeSqlCeConnection(cn)

        Catch ex As DataException
            ' A DataException goes up to the caller with only its message, while every other
            ' exception is logged and reported as False.
            Throw New DataException(ex.Message)
        Catch ex As Exception
            WriteToLogFile("SynchFROMMobileSalesOrderDetail", ex.Message)
            SynchFROMMobileSalesOrderDetail = False
        Finally
            dsDataDetail = Nothing
            If Not cn Is Nothing Then cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the server SalesOrder table has at least one row with this order number.
    ''' Single quotes are doubled so the value stays inside its literal, e.g. SO'1 becomes 'SO''1'.
    ''' Errors are logged with the query and rethrown as a plain Exception with only the message, so
    ''' callers must handle a throw rather than a False.
    ''' </summary>
    Public Shared Function IsSalesOrderExisted(ByVal strSalesOrderNo As String) As Boolean
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        IsSalesOrderExisted = False

        Try
            strSelectQuery = "SELECT     * FROM dbo.SalesOrder WHERE     (dbo.SalesOrder.SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "')"

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        IsSalesOrderExisted = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLogFile("IsSalesOrderExisted", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The same check against server SalesOrderDetail, matching both the order number and ItemCode;
    ''' the parameter named strItemNo is compared with the ItemCode column, not ItemNo.
    ''' </summary>
    Public Shared Function IsSalesOrderItemExisted(ByVal strSalesOrderNo As String, ByVal strItemNo As String) As Boolean
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        IsSalesOrderItemExisted = False
        Try
            strSelectQuery = "SELECT     * FROM dbo.SalesOrderDetail " & _
                "WHERE     dbo.SalesOrderDetail.SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "' AND dbo.SalesOrderDetail.ItemCode = '" & Replace(strItemNo, "'", "''") & "'"

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        IsSalesOrderItemExisted = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLogFile("IsSalesOrderItemExisted", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the SalesOrderID of the first server row with this order number, or 0 when none
    ''' matches. The value passes through ToString before CLng, so a DBNull becomes an empty string
    ''' and makes CLng throw; that error is logged and rethrown.
    ''' </summary>
    Public Shared Function GetSalesOrderID(ByVal strSalesOrderNo As String) As Long
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        GetSalesOrderID = 0

        Try
            strSelectQuery = "SELECT     SalesOrderID " & _
                                "FROM dbo.SalesOrder " & _
                                "WHERE     dbo.SalesOrder.SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "' "

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        GetSalesOrderID = CLng(dsData.Tables(0).Rows(0).Item("SalesOrderID").ToString())
                    End If

                End If
            End If

        Catch ex As Exception
            WriteToLogFile("GetSalesOrderID", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inserts one server SalesOrder row, with every value sent as a quoted literal. Any exception,
    ''' including one from ExecuteNonQuery, is logged with the query and gives False.
    ''' </summary>
    Public Shared Function InsertSalesOrder( _
                                ByVal strTxnID As String, _
                                ByVal strSalesOrderNo As String, _
                                ByVal strSalesOrderCreatedDate As String, _
                                ByVal strSalesOrderModifiedDate As String, _
                                ByVal strSalesOrderCustomerFullName As String, _
                                ByVal strSalesOrderDueDate As String, _
                                ByVal strSalesOrderShipDate As String, _
                                ByVal strSalesOrderSubTotal As String, _
                                ByVal strSalesOrderTotalAmount As String, _
                                ByVal blnIsOpen As Boolean _
                                ) As Boolean

        Dim strInsertQuery As String = ""

        InsertSalesOrder = True
        Try
            ' The customer name uses String.Replace, so a Nothing name throws
            ' NullReferenceException before any SQL runs and the method returns False; the other
            ' values use the VB Replace function. blnIsOpen is joined in as its text, "True" or
            ' "False".
            strInsertQuery = "INSERT INTO SalesOrder(" & _
                                "SalesOrderNo," & _
                                "SalesOrderCreatedDate," & _
                                "SalesOrderModifiedDate," & _
                                "SalesOrderCustomerFullName," & _
                                "SalesOrderDueDate," & _
                                "SalesOrderShipDate," & _
                                "SalesOrderSubTotal," & _
                                "SalesOrderTotalAmount," & _
                                "SalesOrderTxnId," & _
                                "SalesOrderIsOpen" & _
                                ") VALUES('" & Replace(strSalesOrderNo, "'", "''") & _
                                "','" & Replace(strSalesOrderCreatedDate, "'", "''") & _
                                "','" & Replace(strSalesOrderModifiedDate, "'", "''") & _
                                "','" & strSalesOrderCustomerFullName.Replace("'", "''") & _
                                "','" & Replace(strSalesOrderDueDate, "'", "''") & _
                                "','" & Replace(strSalesOrderShipDate, "'", "''") & _
                                "','" & Replace(strSalesOrderSubTotal, "'", "''") & _
                                "','" & Replace(strSalesOrderTotalAmount, "'", "''") & _
                                "','" & Replace(strTxnID, "'", "''") & _
                                "','" & blnIsOpen & _
                                "') "

            ' Comparing the count with 0 makes an insert that affected no rows return False as
            ' well.
            InsertSalesOrder = (ExecuteNonQuery(gConnectionString, CommandType.Text, strInsertQuery) <> 0)

        Catch ex As Exception
            WriteToLogFile("InsertSalesOrder", ex.Message & vbCrLf & strInsertQuery)
            InsertSalesOrder = False
        End Try


    End Function

    ''' <summary>
    ''' Returns all server SalesOrderDetail rows of one order in Tables(0), possibly none; errors
    ''' are logged and rethrown as a plain Exception.
    ''' </summary>
    Public Shared Function GetSalesOrderDetailDataset(ByVal strSalesOrderNo As String) As System.Data.DataSet
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        Try
            strSelectQuery = "SELECT SalesOrderDetailID, ItemCode, ItemNo, ItemDescription, ItemQty, ItemActualQty, SalesOrderID, DateStamp, SalesOrderNo, ItemTxnID, ItemInvoicedQty FROM SalesOrderDetail " & _
            "WHERE SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "'"

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

        Catch ex As Exception
            WriteToLogFile("GetSalesOrderDetailDataset", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try

        Return dsData
    End Function

    ''' <summary>
    ''' Deletes every row of the server SalesOrder table, not the device one. The row count is
    ''' ignored, so an already empty table still returns True; only an exception gives False.
    ''' </summary>
    Public Shared Function DeleteSalesOrder() As Boolean
        Dim strQuery As String = ""

        DeleteSalesOrder = True
        Try
            strQuery = "DELETE FROM SalesOrder"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)

        Catch ex As Exception
            WriteToLogFile("DeleteSalesOrder", ex.Message & vbCrLf & strQuery)
            DeleteSalesOrder = False
        End Try

    End Function

    ''' <summary>
    ''' Works like DeleteSalesOrder, but for the server SalesOrderDetail table.
    ''' </summary>
    Public Shared Function DeleteSalesOrderDetail() As Boolean
        Dim strQuery As String = ""

        DeleteSalesOrderDetail = True
        Try
            strQuery = "DELETE FROM SalesOrderDetail"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)
        Catch ex As Exception
            WriteToLogFile("DeleteSalesOrderDetail", ex.Message & vbCrLf & strQuery)
            DeleteSalesOrderDetail = False
        End Try

    End Function

    ''' <summary>
    ''' Inserts one server SalesOrderDetail row. SalesOrderID is written unquoted as a number, e.g.
    ''' 42, and every other value is a quoted string. ItemNo, ItemDesc and ItemCode go through
    ''' String.Replace, so Nothing in any of them is caught, logged and gives False. The row count
    ''' is not checked, so the result is True whenever no exception is raised.
    ''' </summary>
    Public Shared Function InsertSalesOrderItem( _
                                    ByVal strItemNo As String, _
                                    ByVal strItemDesc As String, _
                                    ByVal strItemQty As String, _
                                    ByVal strItemActualQty As String, _
                                    ByVal lngSalesOrderID As Long, _
                                    ByVal strSalesOrderNo As String, _
                                    ByVal strDateStamp As String, _
                                    ByVal strTxnID As String, ByVal strInvoicedQty As String, ByVal strItemCode As String) As Boolean

        Dim strInsertQuery As String = ""

        InsertSalesOrderItem = True
        Try
            strInsertQuery = "INSERT INTO SalesOrderDetail(" & _
                                    "ItemNo," & _
                                    "ItemDescription," & _
                                    "ItemQty," & _
                                    "ItemActualQty," & _
                                    "SalesOrderID," & _
                                    "DateStamp," & _
                                    "SalesOrderNo," & _
                                    "ItemTxnID," & _
                                    "ItemInvoicedQty," & _
                                    "ItemCode" & _
                                    ") VALUES('" & strItemNo.Replace("'", "''") & _
                                    "','" & strItemDesc.Replace("'", "''") & _
                                    "','" & Replace(strItemQty, "'", "''") & _
                                    "','" & Replace(strItemActualQty, "'", "''") & _
                                    "'," & CStr(lngSalesOrderID) & _
                                    ",'" & Replace(strDateStamp, "'", "''") & _
                                    "','" & Replace(strSalesOrderNo, "'", "''") & _
                                    "','" & Replace(strTxnID, "'", "''") & _
                                    "', '" & Replace(strInvoicedQty, "'", "''") & _
                                    "', '" & strItemCode.Replace("'", "''") & _
                                    "') "


            ExecuteNonQuery(gConnectionString, CommandType.Text, strInsertQuery)

        Catch ex As Exception
            WriteToLogFile("InsertSalesOrderItem", ex.Message & vbCrLf & strInsertQuery)
            InsertSalesOrderItem = False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites one order line found by SalesOrderNo and ItemNo. ItemCode is among the columns set,
    ''' so this can change the ItemCode that other methods here match on. Zero matched rows still
    ''' returns True, since the count is ignored.
    ''' </summary>
    Public Shared Function UpdateSalesOrderItem( _
                                   ByVal strItemNo As String, _
                                   ByVal strItemDesc As String, _
                                   ByVal strItemQty As String, _
                                   ByVal strItemActualQty As String, _
                                   ByVal strSalesOrderNo As String, _
                                   ByVal strDateStamp As String, ByVal strInvoicedQty As String, ByVal strItemCode As String) As Boolean

        Dim strQuery As String = ""

        UpdateSalesOrderItem = True
        Try
            strQuery = "UPDATE SalesOrderDetail SET " & _
                                               "ItemDescription = '" & strItemDesc.Replace("'", "''") & _
                                               "',ItemQty = '" & Replace(strItemQty, "'", "''") & _
                                               "',ItemActualQty = '" & Replace(strItemActualQty, "'", "''") & _
                                               "',ItemInvoicedQty = '" & Replace(strInvoicedQty, "'", "''") & _
                                               "',DateStamp = '" & Replace(strDateStamp, "'", "''") & _
                                               "', ItemCode = '" & Replace(strItemCode, "'", "''") & _
                                               "' WHERE SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & _
                                               "' AND ItemNo = '" & strItemNo.Replace("'", "''") & _
                                               "'"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)

        Catch ex As Exception
            WriteToLogFile("UpdateSalesOrderItem", ex.Message & vbCrLf & strQuery)
            UpdateSalesOrderItem = False
        End Try

    End Function
 
    ''' <summary>
    ''' Has no As clause, so it returns an Object holding a Boolean, which the callers' If
    ''' statements convert. The key is ForSalesOrderNo plus ItemBarcode, the same pair the insert
    ''' and update below write and match. Errors are logged and rethrown.
    ''' </summary>
    Public Shared Function IsSalesOrderTransactionDetailExisted(ByVal strSalesOrderNo As String, ByVal strItemNo As String)
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        IsSalesOrderTransactionDetailExisted = False
        Try

            strSelectQuery = "SELECT     * FROM dbo.SalesOrderDetailTransaction WHERE dbo.SalesOrderDetailTransaction.ForSalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "' AND ItemBarcode = '" & Replace(strItemNo, "'", "''") & "'"

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        IsSalesOrderTransactionDetailExisted = True
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToLogFile("IsSalesOrderTransactionDetailExisted", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds one server transaction row. An empty ship quantity is stored as "0", while a Nothing
    ''' one throws on Length, is logged and gives False. ForSalesOrderID is written unquoted, and
    ''' success means only that no exception was raised.
    ''' </summary>
    Public Shared Function InsertSalesOrderTransactionDetail( _
                ByVal lngSalesOrderID As Long, _
                ByVal strDate As String, _
                ByVal strItemNo As String, _
                ByVal strQty As String, _
                ByVal strItemActualQty As String, _
                ByVal strSalesOrderNo As String, ByVal strItemDesc As String, ByVal strInvoicedQty As String) As Boolean

        Dim strInsertQuery As String = ""

        InsertSalesOrderTransactionDetail = True
        Try
            If strItemActualQty.Length = 0 Then strItemActualQty = "0"
            strInsertQuery = "INSERT INTO SalesOrderDetailTransaction(" & _
                                "TransactionDate," & _
                                "ItemBarcode," & _
                                "OrderedQty," & _
                                "ShipQty," & _
                                "ItemDesc," & _
                                "ForSalesOrderID," & _
                                "ForSalesOrderNo," & _
                                "InvoicedQty" & _
                                ") VALUES('" & Replace(strDate, "'", "''") & _
                                "','" & strItemNo.Replace("'", "''") & _
                                "','" & Replace(strQty, "'", "''") & _
                                "','" & Replace(strItemActualQty, "'", "''") & _
                                "','" & strItemDesc.Replace("'", "''") & _
                                "'," & lngSalesOrderID & _
                                ",'" & Replace(strSalesOrderNo, "'", "''") & _
                                "','" & Replace(strInvoicedQty, "'", "''") & _
                                "') "

            ExecuteNonQuery(gConnectionString, CommandType.Text, strInsertQuery)

        Catch ex As Exception
            WriteToLogFile("InsertSalesOrderTransactionDetail", ex.Message & vbCrLf & strInsertQuery)

            InsertSalesOrderTransactionDetail = False
        End Try
    End Function

    ''' <summary>
    ''' Updates the transaction row with the same ForSalesOrderNo and ItemBarcode, using the same
    ''' empty-to-"0" rule for ShipQty. ForSalesOrderID is not among the columns set, so it keeps the
    ''' value from the first insert.
    ''' </summary>
    Public Shared Function UpdatedSalesOrderTransactionDetail( _
                    ByVal strDate As String, _
                     ByVal strItemNo As String, _
                    ByVal strQty As String, _
                    ByVal strItemActualQty As String, _
                    ByVal strSalesOrderNo As String, ByVal strDesc As String, ByVal strInvoicedQty As String) As Boolean

        Dim strQuery As String = ""

        UpdatedSalesOrderTransactionDetail = True
        Try
            If strItemActualQty.Length = 0 Then strItemActualQty = "0"
            strQuery = "UPDATE SalesOrderDetailTransaction SET " & _
                                               "TransactionDate = '" & Replace(strDate, "'", "''") & _
                                               "',OrderedQty = '" & Replace(strQty, "'", "''") & _
                                               "',ShipQty = '" & Replace(strItemActualQty, "'", "''") & _
                                               "', ItemDesc = '" & strDesc.Replace("'", "''") & _
                                               "', InvoicedQty = '" & Replace(strInvoicedQty, "'", "''") & _
                                               "' WHERE ForSalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & _
                                               "' AND ItemBarcode = '" & strItemNo.Replace("'", "''") & _
                                               "'"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)

        Catch ex As Exception
            WriteToLogFile("UpdatedSalesOrderTransactionDetail", ex.Message & vbCrLf & strQuery)
            UpdatedSalesOrderTransactionDetail = False
        End Try

    End Function

    ''' <summary>
    ''' Sets ItemActualQty on the server SalesOrderDetail row matched by SalesOrderNo and ItemCode,
    ''' comparing the parameter named strItemNo with ItemCode. An empty quantity is written as "0";
    ''' for example, a line synced back with ShipQty "" ends with ItemActualQty '0'.
    ''' </summary>
    Public Shared Function UpdatedSalesOrderDetail( _
  ByVal strSalesOrderNo As String, _
                ByVal strItemNo As String, _
                ByVal strItemActualQty As String) As Boolean

        Dim strQuery As String = ""

        UpdatedSalesOrderDetail = True
        Try
            If strItemActualQty.Length = 0 Then strItemActualQty = "0"
            strQuery = "UPDATE SalesOrderDetail SET " & _
                                               "ItemActualQty = '" & Replace(strItemActualQty, "'", "''") & _
                                               "' WHERE SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & _
                                               "' AND ItemCode = '" & Replace(strItemNo, "'", "''") & _
                                               "'"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)

        Catch ex As Exception
            WriteToLogFile("UpdatedSalesOrderDetail", ex.Message & vbCrLf & strQuery)
            UpdatedSalesOrderDetail = False
        End Try

    End Function

    ''' <summary>
    ''' Overwrites the header columns of the server order with this SalesOrderNo. SalesOrderTxnId
    ''' and SalesOrderIsOpen are not touched; among the methods here only InsertSalesOrder sets
    ''' them. Returns True unless an exception is raised, even when no row matched.
    ''' </summary>
    Public Shared Function UpdateSalesOrder( _
                          ByVal strSalesOrderNo As String, _
                          ByVal strSalesOrderCreatedDate As String, _
                          ByVal strSalesOrderModifiedDate As String, _
                          ByVal strSalesOrderCustomerFullName As String, _
                          ByVal strSalesOrderDueDate As String, _
                          ByVal strSalesOrderShipDate As String, _
                          ByVal strSalesOrderSubTotal As String, _
                          ByVal strSalesOrderTotalAmount As String) As Boolean

        Dim strQuery As String = ""

        UpdateSalesOrder = True
        Try

            strQuery = "UPDATE SalesOrder SET " & _
                        "SalesOrderCreatedDate = '" & Replace(strSalesOrderCreatedDate, "'", "''") & _
                        "',SalesOrderModifiedDate = '" & Replace(strSalesOrderModifiedDate, "'", "''") & _
                        "',SalesOrderCustomerFullName = '" & strSalesOrderCustomerFullName.Replace("'", "''") & _
                        "',SalesOrderDueDate = '" & Replace(strSalesOrderDueDate, "'", "''") & _
                        "',SalesOrderShipDate = '" & Replace(strSalesOrderShipDate, "'", "''") & _
                        "',SalesOrderSubTotal = '" & Replace(strSalesOrderSubTotal, "'", "''") & _
                        "',SalesOrderTotalAmount = '" & Replace(strSalesOrderTotalAmount, "'", "''") & _
                        "' WHERE (SalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & _
                        "')"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strQuery)

        Catch ex As Exception
            WriteToLogFile("UpdateSalesOrder", ex.Message & vbCrLf & strQuery)
            UpdateSalesOrder = False
        End Try

    End Function

    ''' <summary>
    ''' Fills a new typed SalesOrderDataSet through its matching adapter. There is no handler, so
    ''' any failure goes straight to the caller.
    ''' </summary>
    Public Shared Function GetSalesOrderDataset() As System.Data.DataSet

        Dim sodsSalesOrder As New OrderPickingManagerDK.SalesOrderDataSet

        Dim soDataAdapter As New OrderPickingManagerDK.SalesOrderDataAdapter

        soDataAdapter.Fill(sodsSalesOrder)

        GetSalesOrderDataset = sodsSalesOrder
    End Function


    ''' <summary>
    ''' Reads the server SalesOrderDetailTransaction table, where SynchFROMMobileSalesOrderDetail
    ''' writes device results, and aliases ItemBarcode back to ItemNo. Unlike the other readers it
    ''' logs and returns Nothing on error, so callers must check for Nothing before using Tables(0).
    ''' </summary>
    Public Shared Function GetDeviceSalesOrderDetailDataset(ByVal strSalesOrderNo As String) As System.Data.DataSet
        
        Dim strSelectQuery As String = ""

        GetDeviceSalesOrderDetailDataset = New System.Data.DataSet
        
        Try
            strSelectQuery = "SELECT     SalesOrderDetailTransactionID, ForSalesOrderID, ItemBarcode as ItemNo, ItemDesc, OrderedQty, ShipQty, ForSalesOrderNo, TransactionDate " & _
                "FROM dbo.SalesOrderDetailTransaction " & _
                "WHERE dbo.SalesOrderDetailTransaction.ForSalesOrderNo = '" & Replace(strSalesOrderNo, "'", "''") & "'"

            GetDeviceSalesOrderDetailDataset = ReturnDataset(gConnectionString, strSelectQuery)

        Catch ex As Exception
            WriteToLogFile("GetDeviceSalesOrderDetailDataset", ex.Message & vbCrLf & strSelectQuery)
            GetDeviceSalesOrderDetailDataset = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Returns an Object holding True when the server SalesOrderStatus table has any row; errors
    ''' are logged and rethrown.
    ''' </summary>
    Public Shared Function IsSalesOrderStatusExisted()
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        IsSalesOrderStatusExisted = False
        Try

            strSelectQuery = "SELECT     * FROM dbo.SalesOrderStatus "

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        IsSalesOrderStatusExisted = True
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToLogFile("IsSalesOrderStatusExisted", ex.Message & vbCrLf & strSelectQuery)
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets IsGetDataFromDeviceRequired on every SalesOrderStatus row, since the statement has no
    ''' WHERE clause, and writes the value as the text "True" or "False". If the table is empty,
    ''' nothing changes and the method still returns True.
    ''' </summary>
    Public Shared Function UpdateSalesOrderStatus(ByVal blnIsOpen As Boolean) As Boolean

        Dim strUpdateQuery As String = ""

        UpdateSalesOrderStatus = True
        Try
            strUpdateQuery = "UPDATE SalesOrderStatus SET " & _
                    "IsGetDataFromDeviceRequired = '" & blnIsOpen.ToString & _
                    "'"
            ExecuteNonQuery(gConnectionString, CommandType.Text, strUpdateQuery)

        Catch ex As Exception
            WriteToLogFile("UpdateSalesOrderStatus", ex.Message & vbCrLf & strUpdateQuery)
            UpdateSalesOrderStatus = False
        End Try

    End Function

    ''' <summary>
    ''' Adds a SalesOrderStatus row holding "True" or "False". GetSalesOrderStatus reads only the
    ''' first row, so any further rows are changed by UpdateSalesOrderStatus but never read.
    ''' </summary>
    Public Shared Function InsertSalesOrderStatus(ByVal blnIsOpen As Boolean) As Boolean

        Dim strInsertQuery As String = ""

        InsertSalesOrderStatus = True
        Try
            strInsertQuery = "INSERT INTO SalesOrderStatus(" & _
                                "IsGetDataFromDeviceRequired" & _
                                ") VALUES('" & blnIsOpen.ToString & _
                                "')"

            ExecuteNonQuery(gConnectionString, CommandType.Text, strInsertQuery)

        Catch ex As Exception
            WriteToLogFile("InsertSalesOrderStatus", ex.Message & vbCrLf & strInsertQuery)
            InsertSalesOrderStatus = False
        End Try

    End Function

    ''' <summary>
    ''' Reads the flag from the first SalesOrderStatus row, and CBool turns its text, e.g. "True",
    ''' into a Boolean. An empty table gives False, but a failed query gives True, so an unreadable
    ''' status counts as device data still waiting to be fetched.
    ''' </summary>
    Public Shared Function GetSalesOrderStatus() As Boolean
        Dim dsData As System.Data.DataSet
        Dim strSelectQuery As String = ""

        dsData = New System.Data.DataSet
        GetSalesOrderStatus = False
        Try

            strSelectQuery = "SELECT     * FROM dbo.SalesOrderStatus "

            dsData = ReturnDataset(gConnectionString, strSelectQuery)

            If Not (dsData Is Nothing) Then
                If Not (dsData.Tables(0) Is Nothing) Then
                    If dsData.Tables(0).Rows.Count > 0 Then
                        ' A DBNull flag becomes an empty string, which makes CBool throw, and the
                        ' handler below then returns True.
                        GetSalesOrderStatus = CBool(dsData.Tables(0).Rows(0).Item("IsGetDataFromDeviceRequired").ToString())
                    End If
                End If
            End If
        Catch ex As Exception
            WriteToLogFile("GetDeviceSalesOrderDetailDataset", ex.Message & vbCrLf & strSelectQuery)
            GetSalesOrderStatus = True
        End Try
    End Function
End Class
