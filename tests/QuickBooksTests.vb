Imports OrderPickingManager

Public Class QuickBooksTests

    ''' <summary>
    ''' Reads the SalesOrderNo cell of each grid row in display order, so a test can compare the
    ''' listed orders with one array.
    ''' </summary>
    Private Function OrderNumbers(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid) As String()
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(i) grid.Rows(i).Cells("SalesOrderNo").Value.ToString).ToArray
    End Function

    ''' <summary>
    ''' Finds a sales order line in the company XML by its TxnLineID and returns its Invoiced count
    ''' as text; the XPath is built by concatenation, so the ID must contain no quote.
    ''' </summary>
    Private Function Invoiced(ByVal lineID As String) As String
        Return TestSupport.CompanyFile.SelectSingleNode("//SalesOrderLineRet[TxnLineID='" & lineID & "']/Invoiced").InnerText
    End Function

    ''' <summary>
    ''' The open orders saved on the server, with order 1002's Hinge picked.
    ''' </summary>
    Private Sub SaveTheOrdersAndPickTheHinge()
        ' The orders are listed and saved through the form, and then order 1002's Hinge line gets
        ' an actual quantity of 6.
        TestSupport.ResetAll()
        Using form As New frmSendSO
            Assert.True(form.GetSOFromQuickBook())
        End Using
        Assert.True(clsDatabaseFunctions.UpdatedSalesOrderDetail("1002", "Hinge", "6"))
    End Sub

    <Fact>
    Public Sub GetSalesOrdersListsTheOpenOrdersAndSavesThem()
        TestSupport.ResetAll()
        ' Due and ship dates are optional on an order.
        Dim company As Xml.XmlDocument = TestSupport.CompanyFile
        ' Removes 1001's due date and 1002's ship date and saves the file to the path that the
        ' import reads, so the import meets orders without those elements.
        For Each xpath As String In {"//SalesOrderRet[RefNumber='1001']/DueDate", "//SalesOrderRet[RefNumber='1002']/ShipDate"}
            Dim node As Xml.XmlNode = company.SelectSingleNode(xpath)
            node.ParentNode.RemoveChild(node)
        Next
        company.Save(mdlStartUp.gStrQBFile)

        Using form As New frmSendSO
            Assert.True(form.GetSOFromQuickBook())
            ' 1000 is fully invoiced and is left out.
            Assert.Equal({"1001", "1002", "1003", "1004"}, OrderNumbers(form.dgQuickBookSO))
        End Using

        ' All four listed orders are saved on the server, and order 1001 keeps its three lines.
        Assert.Equal(4, TestSupport.ServerTable("SELECT * FROM SalesOrder").Rows.Count)
        Dim lines As DataTable = TestSupport.ServerTable("SELECT ItemNo, ItemCode, ItemQty, ItemTxnID FROM SalesOrderDetail WHERE SalesOrderNo = '1001' ORDER BY ItemCode")
        Assert.Equal({"Bolt", "Bolt Large", "Washer"}, lines.Rows.Cast(Of DataRow).Select(Function(r) r("ItemCode").ToString))
        ' The barcode is the exact item's, not that of an item whose name contains it.
        Assert.Equal("9312345000019", lines.Rows(0)("ItemNo"))
        Assert.Equal("9312345000026", lines.Rows(1)("ItemNo"))
        ' The server line keeps the TxnLineID of its order line in the company file.
        Assert.Equal("4-1796119200", lines.Rows(0)("ItemTxnID"))
    End Sub

    <Fact>
    Public Sub DateFilterKeepsTheOrdersModifiedInTheRange()
        TestSupport.ResetAll()

        Using form As New frmSendSO
            ' With the filter on, only orders modified between 8 and 12 December 2026 are listed;
            ' in the test company file these are 1002 and 1003, which hold five lines between
            ' them.
            form.chkEnableFilter.Checked = True
            form.dtpkStartDate.Value = New Date(2026, 12, 8)
            form.dtpkEndDate.Value = New Date(2026, 12, 12)
            Assert.True(form.GetSOFromQuickBook())
            Assert.Equal({"1002", "1003"}, OrderNumbers(form.dgQuickBookSO))
        End Using

        Assert.Equal(5, TestSupport.ServerTable("SELECT * FROM SalesOrderDetail").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetSalesOrdersRefusesAnEndBeforeTheStart()
        TestSupport.ResetAll()

        ' The timer closes the dialog titled "Invalid Date Range" so that the refusal can return
        ' False without a user, and nothing is saved on the server.
        Using form As New frmSendSO, answer As Timer = TestSupport.AnswerForms(Sub(f) If f.Text = "Invalid Date Range" Then f.Close())
            form.dtpkStartDate.Value = New Date(2026, 12, 12)
            form.dtpkEndDate.Value = New Date(2026, 12, 8)
            Assert.False(form.GetSOFromQuickBook())
        End Using

        Assert.Equal(0, TestSupport.ServerTable("SELECT * FROM SalesOrder").Rows.Count)
    End Sub

    <Fact>
    Public Sub GetButtonTellsWhenTheOrdersCannotBeSaved()
        TestSupport.ResetAll()
        Dim before As String = mdlStartUp.gConnectionString
        Dim shown As New List(Of String)
        Try
            ' master holds none of the program's tables.
            mdlStartUp.gConnectionString = before.Replace("Initial Catalog=OrderPicking", "Initial Catalog=master")
            ' Only forms titled "Error" are counted and closed; the assertion expects exactly one,
            ' so a second error box would fail the test.
            Using form As New frmSendSO, answer As Timer = TestSupport.AnswerForms(Sub(f) If f.Text = "Error" Then shown.Add(f.Text) : f.Close())
                form.Show()
                form.btnGetSOFromQuickBook.PerformClick()
            End Using
        Finally
            ' Restored in Finally so that later tests keep the OrderPicking catalog.
            mdlStartUp.gConnectionString = before
        End Try
        Assert.Equal({"Error"}, shown)
    End Sub

    <Fact>
    Public Sub CreateInvoiceKeepsTheOrdersWhenTheCompanyFileCannotBeOpened()
        SaveTheOrdersAndPickTheHinge()
        ' Appending ".missing" points the global company file path at a file that does not exist.
        mdlStartUp.gStrQBFile &= ".missing"

        ' Every form that opens is closed, so the failure's message box cannot block the test.
        Using answer As Timer = TestSupport.AnswerForms(Sub(f) f.Close())
            Assert.False(New clsQuicken().CreateInvoice())
        End Using

        ' When no invoice can be created, the four saved orders stay on the server.
        Assert.Equal(4, TestSupport.ServerTable("SELECT * FROM SalesOrder").Rows.Count)
    End Sub

    <Fact>
    Public Sub CreateInvoiceInvoicesOnlyThePickedLines()
        SaveTheOrdersAndPickTheHinge()
        ' Order 1002 now has Hinge picked as 6 and Bolt as 5, while its third line stays unpicked.
        Assert.True(clsDatabaseFunctions.UpdatedSalesOrderDetail("1002", "Bolt", "5"))

        Assert.True(New clsQuicken().CreateInvoice())

        ' Each picked line's Invoiced count equals its picked quantity, and the unpicked line
        ' stays at 0.
        Assert.Equal("6", Invoiced("8-1796378400"))
        Assert.Equal("5", Invoiced("9-1796378400"))
        Assert.Equal("0", Invoiced("A-1796378400"))
        ' The orders with nothing picked get no invoice.
        Assert.Equal("0", Invoiced("4-1796119200"))
        Dim invoices As Xml.XmlNodeList = TestSupport.CompanyFile.SelectNodes("//InvoiceRet")
        ' Afterwards the company file holds two InvoiceRet entries, the second billed to Bayside
        ' Builders.
        Assert.Equal(2, invoices.Count)
        Assert.Equal("Bayside Builders", invoices(1).SelectSingleNode("CustomerRef/FullName").InnerText)
        ' A successful run empties both server tables, including the orders that had nothing
        ' picked.
        Assert.Equal(0, TestSupport.ServerTable("SELECT * FROM SalesOrder").Rows.Count)
        Assert.Equal(0, TestSupport.ServerTable("SELECT * FROM SalesOrderDetail").Rows.Count)
    End Sub

    <Fact>
    Public Sub PurchaseOrderAndInvoiceDeletionChangeTheCompanyFile()
        TestSupport.ResetAll()
        Dim quicken As New clsQuicken

        ' TestPOWorks adds a purchase order for "Supplier Example" with an "Item 3" line, as read
        ' back below.
        quicken.TestPOWorks()
        Dim order As Xml.XmlNode = TestSupport.CompanyFile.SelectSingleNode("//PurchaseOrderRet")
        Assert.Equal("Supplier Example", order.SelectSingleNode("VendorRef/FullName").InnerText)
        Assert.Equal("Item 3", order.SelectSingleNode(".//ItemRef/FullName").InnerText)

        ' Deleting this TxnID leaves no InvoiceRet in the file, so after the reset the file holds
        ' no other invoice.
        quicken.QBDeleteInvoice("12-1796292000")
        Assert.Null(TestSupport.CompanyFile.SelectSingleNode("//InvoiceRet"))
    End Sub

End Class
