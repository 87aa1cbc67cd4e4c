' Builds qbXML requests, sends them to QuickBooks through the QBXMLRP2 request processor and turns
' the XML replies into DataSets. Purchase orders and invoices take the same path: a caller fills a
' DataSet shaped by CreatePurchaseOrderDataTables or CreateInvoiceDataTables, NewPurchaseOrder or
' NewInvoice copies its rows into private fields and a private line table, and
' QBCreatePurchaseOrder or QBCreateInvoice reads those back to build the request. The query
' methods build a request and pass the reply to one of three FromXML parsers, and the sales order
' line parser makes one more item query per line to find its barcode. Every request goes through
' QBpost, which opens and closes its own connection and session, and a reply counts as failed
' whenever its text contains "Error". CreateInvoice runs the whole invoicing pass over the sales
' orders held by clsDatabaseFunctions.
Imports System.Text
Imports System.Xml

Imports QBXMLRP2Lib
Imports OrderPickingManagerDKBusinessFramework


''' <summary>
''' The instance fields carry the order being built from one method call to the next, so on one
''' instance a NewPurchaseOrder or NewInvoice call must finish before the next one starts.
''' </summary>
Public Class clsQuicken

    Private dsDataSet As DataSet
    ''' <summary>
    ''' Holds the invoice lines. NewInvoice replaces it with a fresh table on every call, AddItem
    ''' fills it and QBCreateInvoice reads it, and NewInvoice disposes it in its Finally block once
    ''' the request has gone out.
    ''' </summary>
    Private dtItems As DataTable
    ''' <summary>
    ''' NewInvoice sets this from the last row of the Invoice table, and QBCreateInvoice writes it
    ''' into CustomerRef/FullName.
    ''' </summary>
    Private strCustomerName As String = "Customer 1"
    ''' <summary>
    ''' Set together with strCustomerName. QBCreateInvoice puts this same ID into the LinkToTxn of
    ''' every invoice line, so all lines of one invoice must come from one sales order.
    ''' </summary>
    Private strSalesOrderTxnID As String = ""
    Private intOrderID As Integer = 0
    Private dateOrderDate As Date = Date.Now
    Private strJournal As String = "Journal"
    ''' <summary>
    ''' NewPurchaseOrder clears this at its start and then sets it from the PurchaseOrderRet/TxnID
    ''' of the reply, and this value is what NewPurchaseOrder returns.
    ''' </summary>
    Private strTxnID As String = "12-1227056380"
    Private strCompanyCode As String = ""
    Private strCompanyAddress As String = "Address"
    ''' <summary>
    ''' This field and the ones down to strShipMethodFullName hold the purchase order header.
    ''' NewPurchaseOrder overwrites them from the Purchase Order table, and QBCreatePurchaseOrder
    ''' copies them into the request.
    ''' </summary>
    Private strPOFullName As String = "Australian Taxation Office"
    Private strShipToFullName As String = "Australian Taxation Office"
    Private strVendorAddress1 As String = "1a"
    Private strVendorAddress2 As String = "2a"
    Private strVendorCity As String = "1c"
    Private strVendorState As String = "1s"
    Private strVendorPostalCode As String = "1234"
    Private strVendorCountry As String = "au"
    Private strVendorNotes As String = "notes"
    Private strShipAddress1 As String = "a1"
    Private strShipAddress2 As String = "a2"
    Private strShipCity As String = "c1"
    Private strShipState As String = "s1"
    Private strShipPostalCode As String = "1234"
    Private strShipCountry As String = "au"
    Private strShipNotes As String = "notes"
    Private strTermsRefFullName As String = "Net 15"
    Private strShipMethodFullName As String = "ship meth"
    ''' <summary>
    ''' Scratch values for one purchase order line. QBCreatePurchaseOrder overwrites them from each
    ''' row of dtPurchaseOrderLineItems in turn before it writes that line.
    ''' </summary>
    Private strItemRefFullName As String = "Item 1"
    Private decRate As Decimal = 10
    Private decAmount As Decimal = 10
    Private intPOQuantity As Integer = 1
    Private strPODescription As String = ""
    ''' <summary>
    ''' Holds the purchase order lines waiting to be sent. NewPurchaseOrder rebuilds it, and
    ''' AddPurchaseOrderLineItem fills it. Every column is String, so Rate, Amount and Quantity go
    ''' in as text and QBCreatePurchaseOrder converts them back.
    ''' </summary>
    Private dtPurchaseOrderLineItems As DataTable

    ''' <summary>
    ''' Sends one sample purchase order with one line through the normal NewPurchaseOrder path,
    ''' starting from the tables that CreatePurchaseOrderDataTables returns.
    ''' </summary>
    Public Sub TestPOWorks()
        ''Item needs to be created before PO can be created:
        Dim dsPODataSet As DataSet = CreatePurchaseOrderDataTables()
        ' Column names must match the ones NewPurchaseOrder reads back. Assigning to a column name
        ' the table does not have throws ArgumentException.
        Dim drItemLine As DataRow = dsPODataSet.Tables("Items").NewRow()
        drItemLine("FullName") = "Item 3"
        drItemLine("Description") = "A description"
        ' The values go out as written: Rate 33.00, Amount 66.00 and Quantity 1. No code in this
        ' class derives any one of them from the others.
        drItemLine("Amount") = "66.00"
        drItemLine("Rate") = "33.00"
        drItemLine("Quantity") = "1"
        dsPODataSet.Tables("Items").Rows.Add(drItemLine)

        ' One header row is expected. If there are more, NewPurchaseOrder keeps the values of the
        ' last one.
        Dim drNewOrder As DataRow = dsPODataSet.Tables("Purchase Order").NewRow()
        drNewOrder("POFullName") = "Supplier Example"
        drNewOrder("ShipToFullName") = "Customer 1"
        drNewOrder("VendorAddress1") = "Unit 1"
        drNewOrder("VendorAddress2") = "1 Example Rd"
        drNewOrder("VendorCity") = "Test City"
        drNewOrder("VendorState") = "Western Example"
        drNewOrder("VendorPostalCode") = "9000"
        drNewOrder("VendorCountry") = "Example Land"
        drNewOrder("VendorNotes") = "This is an Example"
        drNewOrder("ShipMethodFullName") = "Bike"
        drNewOrder("TermsRefFullName") = "Net 15"
        drNewOrder("ShipAddress1") = "Unit 3"
        drNewOrder("ShipAddress2") = "1 ShipHere Way"
        drNewOrder("ShipCity") = "Shipto City"
        drNewOrder("ShipState") = "ShipTo State"
        drNewOrder("ShipPostalCode") = "A1006"
        drNewOrder("ShipCountry") = "ShipTo Land"
        drNewOrder("ShipNotes") = "This is an example of ShipTo"
        dsPODataSet.Tables("Purchase Order").Rows.Add(drNewOrder)
        ' NewPurchaseOrder catches and reports its own exceptions, so this handler only sees what
        ' escapes that. The TxnID it returns is ignored here.
        Try
            NewPurchaseOrder(dsPODataSet)
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show(ex.Message, "Error")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Create the Datatables used to create a purchase order
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreatePurchaseOrderDataTables() As DataSet
        ' Returns a new, empty DataSet with an Items table for the lines and a Purchase Order
        ' table for the header, with every column typed String. NewPurchaseOrder looks up both
        ' tables and all their columns by these exact names.
        Dim myDataSet As New DataSet
        Dim dtItems As New DataTable
        Dim dtPurchaseOrder As New DataTable

        ''Purchase Order items/lines:
        '"Item Line",Rate, Amount, Quantity, Description"
        dtItems.Columns.Add(New DataColumn("FullName", GetType(String)))
        dtItems.Columns.Add(New DataColumn("Rate", GetType(String)))
        dtItems.Columns.Add(New DataColumn("Amount", GetType(String)))
        dtItems.Columns.Add(New DataColumn("Quantity", GetType(String)))
        dtItems.Columns.Add(New DataColumn("Description", GetType(String)))
        dtItems.TableName = "Items"

        ''Purchase Order
        dtPurchaseOrder.Columns.Add(New DataColumn("POFullName", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipToFullName", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorAddress1", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorAddress2", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorCity", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorState", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorPostalCode", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorCountry", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("VendorNotes", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipMethodFullName", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("TermsRefFullName", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipAddress1", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipAddress2", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipCity", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipState", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipPostalCode", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipCountry", GetType(String)))
        dtPurchaseOrder.Columns.Add(New DataColumn("ShipNotes", GetType(String)))
        dtPurchaseOrder.TableName = "Purchase Order"

        ' The table names set above are the keys that callers use in Tables("Items") and
        ' Tables("Purchase Order").
        myDataSet.Tables.Add(dtItems)
        myDataSet.Tables.Add(dtPurchaseOrder)

        Return myDataSet
    End Function

    ''' <summary>
    ''' Creates a new purchase order in quickbooks file
    ''' </summary>
    ''' <param name="dsPODataSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NewPurchaseOrder(ByVal dsPODataSet As DataSet) As String
        '''This function needs a datatable set up to create a purchase order:
        Try
            ' Reset first, so that any failure below returns an empty string rather than the ID of
            ' an earlier order.
            strTxnID = ""
            ' A fresh table is needed because CreatePurchaseOrderLineDataTable adds the columns
            ' again, and adding a column name that already exists to the same table throws.
            dtPurchaseOrderLineItems = New DataTable
            CreatePurchaseOrderLineDataTable()
            Dim drNewOrder As DataRow
            ' Each row overwrites the same fields, so with several header rows only the last one
            ' reaches the request. With no rows, the request carries whatever values the fields
            ' already hold.
            For Each drNewOrder In dsPODataSet.Tables("Purchase Order").Rows
                ' CStr throws on a DBNull value, so every header column must be filled in. The
                ' exception is caught below and no order is sent.
                strPOFullName = CStr(drNewOrder.Item("POFullName"))
                strShipToFullName = CStr(drNewOrder.Item("ShipToFullName"))
                strVendorAddress1 = CStr(drNewOrder.Item("VendorAddress1"))
                strVendorAddress2 = CStr(drNewOrder.Item("VendorAddress2"))
                strVendorCity = CStr(drNewOrder.Item("VendorCity"))
                strVendorState = CStr(drNewOrder.Item("VendorState"))
                strVendorPostalCode = CStr(drNewOrder.Item("VendorPostalCode"))
                strVendorCountry = CStr(drNewOrder.Item("VendorCountry"))
                strVendorNotes = CStr(drNewOrder.Item("VendorNotes"))
                strShipMethodFullName = CStr(drNewOrder.Item("ShipMethodFullName"))
                strTermsRefFullName = CStr(drNewOrder.Item("TermsRefFullName"))
                strShipAddress1 = CStr(drNewOrder.Item("ShipAddress1"))
                strShipAddress2 = CStr(drNewOrder.Item("ShipAddress2"))
                strShipCity = CStr(drNewOrder.Item("ShipCity"))
                strShipState = CStr(drNewOrder.Item("ShipState"))
                strShipPostalCode = CStr(drNewOrder.Item("ShipPostalCode"))
                strShipCountry = CStr(drNewOrder.Item("ShipCountry"))
                strShipNotes = CStr(drNewOrder.Item("ShipNotes"))
            Next
            Dim drItemLine As DataRow
            ' Rate and Amount are parsed with CDec and Quantity with CInt under the current
            ' culture, so "33.00" becomes 33.00 and "1" becomes 1. A cell that is empty or not
            ' numeric throws and aborts the whole order.
            For Each drItemLine In dsPODataSet.Tables("Items").Rows
                AddPurchaseOrderLineItem(CStr(drItemLine.Item("FullName")), CDec(drItemLine.Item("Rate")), CDec(drItemLine.Item("Amount")), CInt(drItemLine.Item("Quantity")), CStr(drItemLine.Item("Description")))
            Next
            Dim xmlResponseDoc As New XmlDocument
            ' QBCreatePurchaseOrder returns the raw reply, or an empty string after an exception.
            ' LoadXml throws on an empty string, which lands in the catch below and leaves
            ' strTxnID empty.
            xmlResponseDoc.LoadXml(QBCreatePurchaseOrder())
            ' The XPath string() function returns an empty string instead of throwing when the
            ' reply has no PurchaseOrderRet, for example when QuickBooks rejected the request.
            strTxnID = CStr(xmlResponseDoc.CreateNavigator.Evaluate("string(//PurchaseOrderRet/TxnID)"))
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show("New Purchase order failed :" & ex.Message)
            End If
        Finally

        End Try

        ' Returns the TxnID QuickBooks gave the new purchase order, empty when none was created.
        Return strTxnID
    End Function

    ''' <summary>
    ''' Create the datatable for the Purchase Order
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreatePurchaseOrderLineDataTable()
        ' Must run on a table that has no columns yet, which is why NewPurchaseOrder assigns a new
        ' DataTable just before calling it. A duplicate column name throws DuplicateNameException;
        ' the message is shown and the table keeps only the columns added before the failure.
        Try
            ''Purchase Order items/lines:
            '"Item Line",Rate, Amount, Quantity, Description"
            dtPurchaseOrderLineItems.Columns.Add(New DataColumn("FullName", GetType(String)))
            dtPurchaseOrderLineItems.Columns.Add(New DataColumn("Rate", GetType(String)))
            dtPurchaseOrderLineItems.Columns.Add(New DataColumn("Amount", GetType(String)))
            dtPurchaseOrderLineItems.Columns.Add(New DataColumn("Quantity", GetType(String)))
            dtPurchaseOrderLineItems.Columns.Add(New DataColumn("Description", GetType(String)))
            ' The name Items only matters for Tables lookups. QBCreatePurchaseOrder reads this
            ' table directly through the field.
            dtPurchaseOrderLineItems.TableName = "Items"
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show("CreatePurchaseOrderLineDataTable failed :" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The decRate and decAmount parameters shadow the fields of the same name, so this method
    ''' leaves those fields untouched. It returns True once the row is added and False after any
    ''' exception, and NewPurchaseOrder ignores the result.
    ''' </summary>
    Private Function AddPurchaseOrderLineItem(ByVal strItemName As String, decRate As Decimal, _
                                       decAmount As Decimal, ByVal intQuantity As Integer, ByVal strDescription As String) As Boolean
        AddPurchaseOrderLineItem = False
        Try
            Dim dr As DataRow = dtPurchaseOrderLineItems.NewRow
            dr.Item("FullName") = strItemName
            ' A Decimal assigned to a String column is stored in its ToString form under the
            ' current culture. A value parsed from "33.00" keeps its two decimals and is stored as
            ' "33.00", and QBCreatePurchaseOrder later parses it back with CDec.
            dr.Item("Rate") = decRate
            dr.Item("Amount") = decAmount
            dr.Item("Quantity") = intQuantity
            dr.Item("Description") = strDescription
            ''Add to collection:
            dtPurchaseOrderLineItems.Rows.Add(dr)
            AddPurchaseOrderLineItem = True
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show(ex.Message)
            End If
            AddPurchaseOrderLineItem = False
        End Try

    End Function

    ''' <summary>
    ''' Builds one PurchaseOrderAdd request from the header fields and dtPurchaseOrderLineItems,
    ''' sends it through QBpost and returns the raw reply text. On an exception, including one
    ''' rethrown by QBpost, the message is shown and an empty string is returned.
    ''' </summary>
    Private Function QBCreatePurchaseOrder() As String
        Dim strXMLToSend As String = ""
        Dim strResponse As String = ""
        Dim xmlDoc As New XmlDocument

        Try
            ''Create datarequest qbxml
            ''Make the qbxml Root Node <QBXML></QBXML>
            ''Root Nodes:
            Dim objQBXMLNode, objQBXMLMsgsRq, objPurchaseOrderAddRq, objPurchaseOrderAdd, objTxnDate, objAddress, _
                objVendorRef, objVendorRefFullName, objShipToEntityRef, objShipToEntityRefFullName, _
                objAddress1, objAddress2, objAddressCity, objAddressState, objAddressPostalCode, objAddressCountry, _
                objShipAddress, objShipAddress1, objShipAddress2, objShipAddressCity, objShipAddressState, _
                objShipAddressPostalCode, objShipAddressCountry, objTerms, objTermsFullName, _
                objAddressNote, objShipAddressNote, objShipMethod, objShipMethodFullName, _
                objPurchaseOrderLineAdd, objItemRef, objItemRefFullName, objDesc, objQuantity, objRate, objAmount As XmlNode
            Dim objQBDefMacro As XmlAttribute

            ' The document gets no XML declaration node. The declaration and the qbxml version
            ' instruction are added as text just before sending.
            objQBXMLNode = xmlDoc.CreateElement("QBXML")
            xmlDoc.AppendChild(objQBXMLNode)
            ''Create the Msgs purchase order tag:
            objQBXMLMsgsRq = xmlDoc.CreateElement("QBXMLMsgsRq")
            objQBXMLNode.AppendChild(objQBXMLMsgsRq)
            ''Create the onError attribute:
            Dim objQBonError As XmlAttribute
            objQBonError = xmlDoc.CreateAttribute("onError")
            ' stopOnError tells QuickBooks to stop at the first failing request in the message
            ' set, and this set holds only this one request.
            objQBonError.InnerText = "stopOnError"
            objQBXMLMsgsRq.Attributes.SetNamedItem(objQBonError)

            objPurchaseOrderAddRq = xmlDoc.CreateElement("PurchaseOrderAddRq")
            objQBXMLMsgsRq.AppendChild(objPurchaseOrderAddRq)

            objPurchaseOrderAdd = xmlDoc.CreateElement("PurchaseOrderAdd")
            objPurchaseOrderAddRq.AppendChild(objPurchaseOrderAdd)
            ' In qbXML, defMacro gives the new transaction's TxnID a name that later requests in
            ' the same message set can refer to. This message set has no other request.
            objQBDefMacro = xmlDoc.CreateAttribute("defMacro")
            objQBDefMacro.InnerText = "POrderSend"
            objPurchaseOrderAdd.Attributes.SetNamedItem(objQBDefMacro)


            ' qbXML checks child order against its schema. VendorRef, ShipToEntityRef, TxnDate,
            ' VendorAddress, ShipAddress, TermsRef, ShipMethodRef and then the lines must stay in this
            ' sequence.
            objVendorRef = xmlDoc.CreateElement("VendorRef")
            objPurchaseOrderAdd.AppendChild(objVendorRef)
            objVendorRefFullName = xmlDoc.CreateElement("FullName")
            objVendorRefFullName.InnerText = strPOFullName
            objVendorRef.AppendChild(objVendorRefFullName)

            objShipToEntityRef = xmlDoc.CreateElement("ShipToEntityRef")
            objPurchaseOrderAdd.AppendChild(objShipToEntityRef)
            objShipToEntityRefFullName = xmlDoc.CreateElement("FullName")
            objShipToEntityRefFullName.InnerText = strShipToFullName
            objShipToEntityRef.AppendChild(objShipToEntityRefFullName)

            objTxnDate = xmlDoc.CreateElement("TxnDate")
            ' Today's local date is always used, never a date from the data set.
            objTxnDate.InnerText = Date.Now.ToString("yyyy-MM-dd")
            objPurchaseOrderAdd.AppendChild(objTxnDate)


            ' Every address element is written whether or not it has a value, so an empty field
            ' produces an empty tag.
            objAddress = xmlDoc.CreateElement("VendorAddress")
            objPurchaseOrderAdd.AppendChild(objAddress)
            objAddress1 = xmlDoc.CreateElement("Addr1")
            objAddress1.InnerText = strVendorAddress1
            objAddress.AppendChild(objAddress1)
            objAddress2 = xmlDoc.CreateElement("Addr2")
            objAddress2.InnerText = strVendorAddress2
            objAddress.AppendChild(objAddress2)
            objAddressCity = xmlDoc.CreateElement("City")
            objAddressCity.InnerText = strVendorCity
            objAddress.AppendChild(objAddressCity)
            objAddressState = xmlDoc.CreateElement("State")
            objAddressState.InnerText = strVendorState
            objAddress.AppendChild(objAddressState)
            objAddressPostalCode = xmlDoc.CreateElement("PostalCode")
            objAddressPostalCode.InnerText = strVendorPostalCode
            objAddress.AppendChild(objAddressPostalCode)
            objAddressCountry = xmlDoc.CreateElement("Country")
            objAddressCountry.InnerText = strVendorCountry
            objAddress.AppendChild(objAddressCountry)
            objAddressNote = xmlDoc.CreateElement("Note")
            objAddressNote.InnerText = strVendorNotes
            objAddress.AppendChild(objAddressNote)

            objShipAddress = xmlDoc.CreateElement("ShipAddress")
            objPurchaseOrderAdd.AppendChild(objShipAddress)
            objShipAddress1 = xmlDoc.CreateElement("Addr1")
            objShipAddress1.InnerText = strShipAddress1
            objShipAddress.AppendChild(objShipAddress1)
            objShipAddress2 = xmlDoc.CreateElement("Addr2")
            objShipAddress2.InnerText = strShipAddress2
            objShipAddress.AppendChild(objShipAddress2)
            objShipAddressCity = xmlDoc.CreateElement("City")
            objShipAddressCity.InnerText = strShipCity
            objShipAddress.AppendChild(objShipAddressCity)
            objShipAddressState = xmlDoc.CreateElement("State")
            objShipAddressState.InnerText = strShipState
            objShipAddress.AppendChild(objShipAddressState)
            objShipAddressPostalCode = xmlDoc.CreateElement("PostalCode")
            objShipAddressPostalCode.InnerText = strShipPostalCode
            objShipAddress.AppendChild(objShipAddressPostalCode)
            objShipAddressCountry = xmlDoc.CreateElement("Country")
            objShipAddressCountry.InnerText = strShipCountry
            objShipAddress.AppendChild(objShipAddressCountry)
            objShipAddressNote = xmlDoc.CreateElement("Note")
            objShipAddressNote.InnerText = strShipNotes
            objShipAddress.AppendChild(objShipAddressNote)

            objTerms = xmlDoc.CreateElement("TermsRef")
            objPurchaseOrderAdd.AppendChild(objTerms)
            objTermsFullName = xmlDoc.CreateElement("FullName")
            objTermsFullName.InnerText = strTermsRefFullName
            objTerms.AppendChild(objTermsFullName)

            objShipMethod = xmlDoc.CreateElement("ShipMethodRef")
            objPurchaseOrderAdd.AppendChild(objShipMethod)
            objShipMethodFullName = xmlDoc.CreateElement("FullName")
            objShipMethodFullName.InnerText = strShipMethodFullName
            objShipMethod.AppendChild(objShipMethodFullName)

            ''Add the purchase order lines:
            Dim drItemLine As DataRow
            ' Lines follow the row order of dtPurchaseOrderLineItems. Each PurchaseOrderLineAdd is
            ' appended after ShipMethodRef, which keeps the lines last, as the element order above
            ' requires.
            For Each drItemLine In dtPurchaseOrderLineItems.Rows
                strItemRefFullName = drItemLine.Item("FullName").ToString
                ' CDec parses back the string that AddPurchaseOrderLineItem stored. This round
                ' trip relies on the same culture being used for both steps.
                decRate = CDec(drItemLine.Item("Rate").ToString)
                decAmount = CDec(drItemLine.Item("Amount").ToString)
                intPOQuantity = CInt(drItemLine.Item("Quantity").ToString)
                strPODescription = drItemLine.Item("Description").ToString

                objPurchaseOrderLineAdd = xmlDoc.CreateElement("PurchaseOrderLineAdd")
                objPurchaseOrderAdd.AppendChild(objPurchaseOrderLineAdd)
                objItemRef = xmlDoc.CreateElement("ItemRef")
                objPurchaseOrderLineAdd.AppendChild(objItemRef)
                objItemRefFullName = xmlDoc.CreateElement("FullName")
                objItemRefFullName.InnerText = strItemRefFullName
                objItemRef.AppendChild(objItemRefFullName)

                objDesc = xmlDoc.CreateElement("Desc")
                objDesc.InnerText = strPODescription
                objPurchaseOrderLineAdd.AppendChild(objDesc)

                objQuantity = xmlDoc.CreateElement("Quantity")
                ' Quantity is written with Integer.ToString, so a line with quantity 3 sends "3"
                ' with no decimals.
                objQuantity.InnerText = intPOQuantity.ToString
                objPurchaseOrderLineAdd.AppendChild(objQuantity)

                objRate = xmlDoc.CreateElement("Rate")
                ' Two decimals, so 33 becomes "33.00" and 12.5 becomes "12.50". The decimal
                ' separator comes from the current culture.
                objRate.InnerText = decRate.ToString("0.00")
                objPurchaseOrderLineAdd.AppendChild(objRate)

                objAmount = xmlDoc.CreateElement("Amount")
                ' Amount uses the same two-decimal format as Rate, so 66 becomes "66.00".
                objAmount.InnerText = decAmount.ToString("0.00")
                objPurchaseOrderLineAdd.AppendChild(objAmount)
            Next

            ' InnerXml serialises only the element tree, so the XML declaration and the qbxml
            ' version instruction are put in front as plain text. Every request in this class
            ' declares the same version.
            strXMLToSend = "<?xml version=""1.0"" ?><?qbxml version=""6.1""?>" & xmlDoc.InnerXml
            ' QBpost rethrows its exceptions, so a failed connection or session lands in the catch
            ' below and strResponse stays empty.
            strResponse = QBpost(strXMLToSend)
            ''Check for errors:
            If strResponse.Contains("Error") Then
                MessageBox.Show(strResponse)
            End If
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show("Cannot Create PO:" & ex.Message)
            End If
        End Try
        Return strResponse
    End Function

    ''' <summary>
    ''' Returns True when there are no stored sales orders or every invoice call succeeds. It
    ''' returns False when an invoice fails, an exception occurs, or an order has no detail rows.
    ''' The stored sales orders and their details are deleted only on the True path that reaches the
    ''' end.
    ''' </summary>
    Public Function CreateInvoice() As Boolean
        ''Obtains all sales orders
        ''Using each SO, GetSalesOrderDetailDataset:
        ''Runs through each Sales Order Line Ret and takes the Actual Quantity and ItemTxnID
        ''Checks if Actual Quantity is greater than zero.
        ''If so: Create Invoice:
        ''Delete Detail and Delete Sales Order:

        ''Create seperate datasets for Sales order and different for Sales order detail:
        Dim dsInvoiceDataSet As DataSet = CreateInvoiceDataTables()
        Dim drNewDetail As DataRow
        Dim drNewInvoice As DataRow
        Dim dsSalesOrderDataSet As New DataSet
        Dim dsSalesOrderDetailDataSet As New DataSet
        Dim blnSuccess As Boolean = True
        ' Tracks whether the current order produced any line. It is reset only after a successful
        ' NewInvoice, and an order with no positive lines leaves it False, so no invoice is sent
        ' for that order.
        Dim blnItemAdded As Boolean = False

        Try
            ' The first table of this DataSet must supply SalesOrderCustomerFullName,
            ' SalesOrderTxnID and SalesOrderNo, which are read by name below.
            dsSalesOrderDataSet = clsDatabaseFunctions.GetSalesOrderDataset()
            ' Nothing, a null first table or an empty first table all mean there is nothing to
            ' invoice. That counts as success, and nothing is deleted.
            If dsSalesOrderDataSet Is Nothing Then
                Return True
            End If
            If dsSalesOrderDataSet.Tables(0) Is Nothing Then
                Return True
            End If
            If dsSalesOrderDataSet.Tables(0).Rows.Count = 0 Then
                Return True
            End If

            ' The Invoice table is cleared once, not once per order, so it grows by one row per
            ' sales order. NewInvoice keeps the values of the last row, which is always the order
            ' just added.
            dsInvoiceDataSet.Tables("Invoice").Rows.Clear()
            For Each drNewSalesOrder As DataRow In dsSalesOrderDataSet.Tables(0).Rows
                drNewInvoice = dsInvoiceDataSet.Tables("Invoice").NewRow
                drNewInvoice.Item("CustomerName") = drNewSalesOrder.Item("SalesOrderCustomerFullName")
                drNewInvoice.Item("SalesOrderTxnID") = drNewSalesOrder.Item("SalesOrderTxnID")

                dsInvoiceDataSet.Tables("Invoice").Rows.Add(drNewInvoice)

                ' SalesOrderNo is read with CStr, which throws on DBNull and ends the whole pass
                ' through the catch below.
                dsSalesOrderDetailDataSet = clsDatabaseFunctions.GetSalesOrderDetailDataset(CStr(drNewSalesOrder.Item("SalesOrderNo")))

                ' Exit Function returns False here because CreateInvoice has not been assigned
                ' yet. It also skips the deletes, so every stored order stays in place, including
                ' orders already invoiced earlier in this pass.
                If dsSalesOrderDetailDataSet Is Nothing Then
                    Exit Function
                End If
                If dsSalesOrderDetailDataSet.Tables(0) Is Nothing Then
                    Exit Function
                End If
                If dsSalesOrderDetailDataSet.Tables(0).Rows.Count = 0 Then
                    Exit Function
                End If

                ' Items is cleared for each order, so each invoice carries only that order's
                ' lines.
                dsInvoiceDataSet.Tables("Items").Rows.Clear()
                For Each drNewSalesOrderLine As DataRow In dsSalesOrderDetailDataSet.Tables(0).Rows
                    ' ConvertToInt turns text that is not a whole number into 0, so such lines are
                    ' skipped. A line with "3" is invoiced with quantity "3", while "0", "" or
                    ' "2.5" are not. A DBNull value makes CStr throw before ConvertToInt runs.
                    If ConvertToInt(CStr(drNewSalesOrderLine.Item("ItemActualQty"))) > 0 Then
                        drNewDetail = dsInvoiceDataSet.Tables("Items").NewRow
                        ' The ItemTxnID from the stored detail becomes the TxnLineID that
                        ' QBCreateInvoice uses to link the invoice line to the sales order line.
                        drNewDetail.Item("ItemTxnLineID") = drNewSalesOrderLine.Item("ItemTxnID")
                        drNewDetail.Item("ItemQuantity") = drNewSalesOrderLine.Item("ItemActualQty")

                        dsInvoiceDataSet.Tables("Items").Rows.Add(drNewDetail)
                        blnItemAdded = True
                    End If
                Next

                If blnItemAdded Then
                    ' The first failing invoice stops the loop and blocks the deletes. Invoices
                    ' already created for earlier orders stay in QuickBooks.
                    If Not NewInvoice(dsInvoiceDataSet) Then
                        blnSuccess = False
                        Exit For
                    Else
                        blnItemAdded = False
                    End If
                End If
            Next

            If blnSuccess Then
                clsDatabaseFunctions.DeleteSalesOrderDetail()
                clsDatabaseFunctions.DeleteSalesOrder()
            End If

        Catch ex As System.Exception
            ' Any exception skips the deletes and counts as a failure.
            blnSuccess = False
            Call clsUtility.WriteToLogFile("CreateInvoice", ex.Message)
        End Try

        CreateInvoice = blnSuccess
    End Function

    ''' <summary>
    ''' Returns the parsed value for whole-number text, such as 3 for "3", and 0 for any text that
    ''' Integer.Parse rejects, such as "2.5", "" or "abc". With no As clause, the return type is
    ''' Object.
    ''' </summary>
    Private Function ConvertToInt(ByVal strInput As String)
        Dim intReturn As Integer = 0

        Try
            intReturn = Integer.Parse(strInput)
        Catch ex As Exception

        End Try

        Return intReturn
    End Function

    ''' <summary>
    ''' Returns a new DataSet with an Items table (ItemTxnLineID, ItemQuantity) and an Invoice table
    ''' (CustomerName, SalesOrderTxnID), all typed String. NewInvoice reads both tables by these
    ''' names.
    ''' </summary>
    Public Function CreateInvoiceDataTables() As DataSet
        Dim myDataSet As New DataSet

        Dim dtItems As New DataTable
        Dim dtInvoice As New DataTable


        dtItems.Columns.Add(New DataColumn("ItemTxnLineID", GetType(String)))
        dtItems.Columns.Add(New DataColumn("ItemQuantity", GetType(String)))
        dtItems.TableName = "Items"

        ''Invoice Table
        dtInvoice.Columns.Add(New DataColumn("CustomerName", GetType(String)))
        dtInvoice.Columns.Add(New DataColumn("SalesOrderTxnID", GetType(String)))
        dtInvoice.TableName = "Invoice"

        myDataSet.Tables.Add(dtItems)
        myDataSet.Tables.Add(dtInvoice)

        Return myDataSet
    End Function

    ''' <summary>
    ''' Sends a TxnDelRq that deletes the invoice with the given TxnID. An exception, including one
    ''' rethrown by QBpost, is shown and leaves strResponse empty, so the check below shows nothing
    ''' more.
    ''' </summary>
    Public Sub QBDeleteInvoice(ByVal strTxnID As String)
        Dim objXMLBuilder As StringBuilder = New StringBuilder
        Dim strResponse As String = ""

        Try
            With objXMLBuilder
                .Append("<?xml version=""1.0"" ?>")
                .Append("<?qbxml version=""6.1""?>")
                .Append("<QBXML>")
                ' continueOnError lets QuickBooks carry on past a failing request. With the single
                ' request here, the reply still carries that request's status.
                .Append("<QBXMLMsgsRq onError=""continueOnError"">")
                .Append("<TxnDelRq>")
                .Append("<TxnDelType>Invoice</TxnDelType>")
                .Append("<TxnID>")
                .Append(strTxnID)
                .Append("</TxnID>")
                .Append("</TxnDelRq>")
                .Append("</QBXMLMsgsRq>")
                .Append("</QBXML>")

            End With
            strResponse = QBpost(objXMLBuilder.ToString())
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show(ex.Message)
            End If
        End Try

        If strResponse.Contains("Error") Then
            MessageBox.Show(strResponse)
        End If
    End Sub

    ''' <summary>
    ''' Creates a new invoice in the quickbooks file
    ''' </summary>
    ''' <param name="dsInvoiceDataSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NewInvoice(ByVal dsInvoiceDataSet As DataSet) As Boolean
        ' Starts as True. It becomes False when a line cannot be added, when QBCreateInvoice
        ' fails, or when an exception occurs.
        NewInvoice = True

        Try
            ' A new table is needed on each call because CreateDatatable adds the two columns,
            ' which would clash on a table that already has them.
            dtItems = New DataTable
            CreateDatatable()
            Dim drCustomers As DataRow
            ' Only the customer and sales order of the last Invoice row survive. CreateInvoice
            ' relies on this by appending the current order last.
            For Each drCustomers In dsInvoiceDataSet.Tables("Invoice").Rows
                strCustomerName = CStr(drCustomers.Item("CustomerName"))
                strSalesOrderTxnID = CStr(drCustomers.Item("SalesOrderTxnID"))
            Next

            Dim drItemLine As DataRow
            For Each drItemLine In dsInvoiceDataSet.Tables("Items").Rows
                ' Exit Function inside the Try still runs the Finally block, so dtItems is
                ' disposed on this path too.
                If Not AddItem(CStr(drItemLine.Item("ItemTxnLineID")), CStr(drItemLine.Item("ItemQuantity"))) Then
                    NewInvoice = False
                    Exit Function
                End If
            Next
            ' QBCreateInvoice returns False when the reply contains "Error" or when building or
            ' sending the request throws.
            NewInvoice = QBCreateInvoice()
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show("NewInvoice failed :" & ex.Message)
            End If

            Call clsUtility.WriteToLogFile("NewInvoice", ex.Message)
            NewInvoice = False
        Finally
            ' The field keeps pointing at the disposed table until the next call replaces it. Only
            ' QBCreateInvoice reads it, and that call has already finished.
            dtItems.Dispose()
        End Try

        Return NewInvoice
    End Function

    ''' <summary>
    ''' Get the listID - used for returns
    ''' </summary>
    ''' <param name="strName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QBGetSpecificItemDataset(ByVal strName As String) As DataSet
        ' Queries QuickBooks for items whose name contains strName and returns them as the Item
        ' table built by GetItemDataSetFromXML. Returns Nothing, after logging, when the reply
        ' contains "Error" or an exception occurs.
        Dim strXMLToSend As String = ""
        Dim strResponse As String = ""
        Dim xmlDoc As New XmlDocument
        QBGetSpecificItemDataset = Nothing
        Try
            ''Create datarequest qbxml
            ''Make the qbxml Root Node <QBXML></QBXML>
            Dim objQBXMLNode As XmlNode
            objQBXMLNode = xmlDoc.CreateElement("QBXML")
            xmlDoc.AppendChild(objQBXMLNode)

            ''Make the last msgs rs tag <QBXMLMsgsRs></QBXMLMsgsRs>
            Dim objQBXMLMsgsRq As XmlNode
            objQBXMLMsgsRq = xmlDoc.CreateElement("QBXMLMsgsRq")
            objQBXMLNode.AppendChild(objQBXMLMsgsRq)
            ''Create the onError attribute:
            Dim objQBonError As XmlAttribute
            objQBonError = xmlDoc.CreateAttribute("onError")
            objQBonError.InnerText = "continueOnError"
            objQBXMLMsgsRq.Attributes.SetNamedItem(objQBonError)

            Dim objItemQueryRq As XmlNode
            objItemQueryRq = xmlDoc.CreateElement("ItemQueryRq")
            objQBXMLMsgsRq.AppendChild(objItemQueryRq)

            Dim objrequestID As XmlAttribute
            objrequestID = xmlDoc.CreateAttribute("requestID")
            ' The requestID is a fixed tag that QuickBooks echoes back in the reply, and nothing
            ' here reads it.
            objrequestID.InnerText = "123"
            objItemQueryRq.Attributes.SetNamedItem(objrequestID)

            Dim objNameFilter As XmlNode
            objNameFilter = xmlDoc.CreateElement("NameFilter")
            objItemQueryRq.AppendChild(objNameFilter)

            Dim objMatchCriterion As XmlNode
            objMatchCriterion = xmlDoc.CreateElement("MatchCriterion")
            ' Contains matches any item whose name includes strName, so the reply can list several
            ' items. GetSOItemDataSetFromXML picks the exact match by FullName.
            objMatchCriterion.InnerText = "Contains"
            objNameFilter.AppendChild(objMatchCriterion)

            Dim objName As XmlNode
            objName = xmlDoc.CreateElement("Name")
            objName.InnerText = strName
            objNameFilter.AppendChild(objName)

            Dim objOwnerID As XmlNode
            objOwnerID = xmlDoc.CreateElement("OwnerID")
            ' OwnerID 0 asks for the public data extension values. They arrive as DataExtRet
            ' elements, which is where GetItemDataSetFromXML reads the barcode.
            objOwnerID.InnerText = "0"
            objItemQueryRq.AppendChild(objOwnerID)


            strXMLToSend = "<?xml version=""1.0"" ?><?qbxml version=""6.1""?>" + xmlDoc.InnerXml

            strResponse = QBpost(strXMLToSend)
            ''Check for errors:
            If strResponse.Contains("Error") Then
                ' The reply is shown and logged. Exit Function keeps the Nothing assigned above,
                ' so callers must handle a missing DataSet.
                MessageBox.Show(strResponse)
                clsUtility.WriteToLogFile("QBGetSpecificItemDataset", strResponse)
                Exit Function
            End If

            ''Interpret the returned XML
            QBGetSpecificItemDataset = GetItemDataSetFromXML(strResponse)
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("QBGetSpecificItemDataset", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Gets a list of sales orders (only the header - Sales Order number, Customer name, Order creation date/time and modified date/time, Subtotal amount, total amount and the TxnID.
    ''' </summary>
    ''' <param name="dtEndDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QBGetSalesOrderDataset(ByVal dtFromDate As Date, ByVal dtEndDate As Date, ByVal blnEnableDate As Boolean) As DataSet
        ' Returns header rows for the sales orders that are not fully invoiced, optionally limited
        ' to a range of modified dates. Returns Nothing on an error reply or an exception, and
        ' both are logged.
        Dim strXMLToSend As String = ""
        Dim strResponse As String = ""
        Dim xmlDoc As New XmlDocument
        QBGetSalesOrderDataset = Nothing
        Try
            ''Create datarequest qbxml
            ''Make the qbxml Root Node <QBXML></QBXML>

            Dim objQBXMLNode As XmlNode
            objQBXMLNode = xmlDoc.CreateElement("QBXML")
            xmlDoc.AppendChild(objQBXMLNode)

            ''Make the last msgs rs tag <QBXMLMsgsRs></QBXMLMsgsRs>
            Dim objQBXMLMsgsRq As XmlNode
            objQBXMLMsgsRq = xmlDoc.CreateElement("QBXMLMsgsRq")
            objQBXMLNode.AppendChild(objQBXMLMsgsRq)
            ''Create the onError attribute:
            Dim objQBonError As XmlAttribute
            objQBonError = xmlDoc.CreateAttribute("onError")
            objQBonError.InnerText = "stopOnError"
            objQBXMLMsgsRq.Attributes.SetNamedItem(objQBonError)

            Dim objSalesOrderQueryRq As XmlNode
            objSalesOrderQueryRq = xmlDoc.CreateElement("SalesOrderQueryRq")
            objQBXMLMsgsRq.AppendChild(objSalesOrderQueryRq)

            Dim objrequestID As XmlAttribute
            objrequestID = xmlDoc.CreateAttribute("requestID")
            objrequestID.InnerText = "1"
            objSalesOrderQueryRq.Attributes.SetNamedItem(objrequestID)

            ' Without blnEnableDate, every sales order in the company file is requested. With it,
            ' both dates are sent as yyyy-MM-dd, so any time of day on dtFromDate or dtEndDate is
            ' dropped.
            If blnEnableDate Then
                Dim objModifiedDateFilter As XmlNode
                objModifiedDateFilter = xmlDoc.CreateElement("ModifiedDateRangeFilter")
                objSalesOrderQueryRq.AppendChild(objModifiedDateFilter)

                Dim objFromModifiedDate As XmlNode
                objFromModifiedDate = xmlDoc.CreateElement("FromModifiedDate")
                objFromModifiedDate.InnerText = dtFromDate.ToString("yyyy-MM-dd")
                objModifiedDateFilter.AppendChild(objFromModifiedDate)

                Dim objToModifiedDate As XmlNode
                objToModifiedDate = xmlDoc.CreateElement("ToModifiedDate")
                objToModifiedDate.InnerText = dtEndDate.ToString("yyyy-MM-dd")
                objModifiedDateFilter.AppendChild(objToModifiedDate)
            End If

            Dim objIncludeLineItems As XmlNode
            objIncludeLineItems = xmlDoc.CreateElement("IncludeLineItems")
            ' Line items are requested even though GetSODataSetFromXML reads only header fields.
            objIncludeLineItems.InnerText = "true"
            objSalesOrderQueryRq.AppendChild(objIncludeLineItems)

            strXMLToSend = "<?xml version=""1.0"" ?><?qbxml version=""6.1""?>" + xmlDoc.InnerXml
            ' An exception from QBpost is logged by the catch below, and the function returns
            ' Nothing.
            strResponse = QBpost(strXMLToSend)
            ''Check for errors:
            If strResponse.Contains("Error") Then
                MessageBox.Show(strResponse)
                clsUtility.WriteToLogFile("QBGetSalesOrderDataset", strResponse)
                Exit Function
            End If
            ''Interpret the returned XML
            QBGetSalesOrderDataset = GetSODataSetFromXML(strResponse)
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("QBGetSalesOrderDataset", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Gets a specific sales order the detail(s) of the order. (Sales order line returns) where orders were not fully invoiced:
    ''' </summary>
    ''' <param name="dtEndDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QBGetSalesOrderDetailDataset(ByVal dtFromDate As Date, ByVal dtEndDate As Date, ByVal blnEnableDate As Boolean) As DataSet
        ' Sends the same request as QBGetSalesOrderDataset apart from its requestID. The reply
        ' goes to GetSOItemDataSetFromXML, which yields one row per line still to be invoiced.
        Dim strXMLToSend As String = ""
        Dim strResponse As String = ""
        Dim xmlDoc As New XmlDocument
        QBGetSalesOrderDetailDataset = Nothing
        Try
            ''Create datarequest qbxml
            ''Make the qbxml Root Node <QBXML></QBXML>

            Dim objQBXMLNode As XmlNode
            objQBXMLNode = xmlDoc.CreateElement("QBXML")
            xmlDoc.AppendChild(objQBXMLNode)

            ''Make the last msgs rs tag <QBXMLMsgsRs></QBXMLMsgsRs>
            Dim objQBXMLMsgsRq As XmlNode
            objQBXMLMsgsRq = xmlDoc.CreateElement("QBXMLMsgsRq")
            objQBXMLNode.AppendChild(objQBXMLMsgsRq)
            ''Create the onError attribute:
            Dim objQBonError As XmlAttribute
            objQBonError = xmlDoc.CreateAttribute("onError")
            objQBonError.InnerText = "stopOnError"
            objQBXMLMsgsRq.Attributes.SetNamedItem(objQBonError)

            Dim objSalesOrderQueryRq As XmlNode
            objSalesOrderQueryRq = xmlDoc.CreateElement("SalesOrderQueryRq")
            objQBXMLMsgsRq.AppendChild(objSalesOrderQueryRq)

            Dim objrequestID As XmlAttribute
            objrequestID = xmlDoc.CreateAttribute("requestID")
            objrequestID.InnerText = "2"
            objSalesOrderQueryRq.Attributes.SetNamedItem(objrequestID)

            If blnEnableDate Then
                Dim objModifiedDateFilter As XmlNode
                objModifiedDateFilter = xmlDoc.CreateElement("ModifiedDateRangeFilter")
                objSalesOrderQueryRq.AppendChild(objModifiedDateFilter)

                Dim objFromModifiedDate As XmlNode
                objFromModifiedDate = xmlDoc.CreateElement("FromModifiedDate")
                objFromModifiedDate.InnerText = dtFromDate.ToString("yyyy-MM-dd")
                objModifiedDateFilter.AppendChild(objFromModifiedDate)

                Dim objToModifiedDate As XmlNode
                objToModifiedDate = xmlDoc.CreateElement("ToModifiedDate")
                objToModifiedDate.InnerText = dtEndDate.ToString("yyyy-MM-dd")
                objModifiedDateFilter.AppendChild(objToModifiedDate)
            End If

            Dim objIncludeLineItems As XmlNode
            objIncludeLineItems = xmlDoc.CreateElement("IncludeLineItems")
            objIncludeLineItems.InnerText = "true"
            objSalesOrderQueryRq.AppendChild(objIncludeLineItems)

            strXMLToSend = "<?xml version=""1.0"" ?><?qbxml version=""6.1""?>" + xmlDoc.InnerXml
            ' This session is closed before parsing starts, and each item lookup made during
            ' parsing opens a session of its own.
            strResponse = QBpost(strXMLToSend)
            ''Check for errors:
            If strResponse.Contains("Error") Then
                MessageBox.Show(strResponse)
                clsUtility.WriteToLogFile("QBGetSalesOrderDetailDataset", strResponse)
                Exit Function
            End If
            ''Interpret the returned XML
            QBGetSalesOrderDetailDataset = GetSOItemDataSetFromXML(strResponse)
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("QBGetSalesOrderDetailDataset", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Create a dataset of Sales Orders - called from QBGetSalesOrderDataset
    ''' </summary>
    ''' <param name="strXML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSODataSetFromXML(ByVal strXML As String) As DataSet
        ' Empty input returns Nothing. Any other missing node or unparseable date throws, is logged
        ' and ends the loop, but rows built before that are still returned.
        Dim dsReturnDataSet As New DataSet
        Dim drReturnDataRow As DataRow
        Dim dtSalesOrder As New DataTable
        Dim xmlDoc As XmlDocument
        Dim xmlSONodes As XmlNodeList

        Try
            If strXML.Length = 0 Then
                Return Nothing
            End If

            dtSalesOrder.Columns.Add(New DataColumn("TxnID", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderNo", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderCustomerFullName", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderDueDate", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderShipDate", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderCreatedDate", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderModifiedDate", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderSubTotal", GetType(String)))
            dtSalesOrder.Columns.Add(New DataColumn("SalesOrderTotalAmount", GetType(String)))

            dtSalesOrder.TableName = "SalesOrder"
            dsReturnDataSet.Tables.Add(dtSalesOrder)

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(strXML)
            xmlSONodes = xmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/SalesOrderQueryRs/SalesOrderRet")
            For Each xmlSONode As XmlNode In xmlSONodes
                ' The comparison is exact and case-sensitive, so an order is admitted only when
                ' the text is "false".
                If xmlSONode.SelectSingleNode("IsFullyInvoiced").InnerText.Equals("false") Then
                    drReturnDataRow = dtSalesOrder.NewRow
                    drReturnDataRow.Item("TxnID") = xmlSONode.SelectSingleNode("TxnID").InnerText
                    ' CDate parses the QuickBooks timestamp under the current culture, and the
                    ' result is reformatted as day/month/year with a 12-hour clock, so 14:05:09
                    ' comes out as "02:05:09 PM".
                    drReturnDataRow.Item("SalesOrderCreatedDate") = CDate(xmlSONode.SelectSingleNode("TimeCreated").InnerText).ToString("dd/MM/yyyy hh:mm:ss tt")
                    drReturnDataRow.Item("SalesOrderModifiedDate") = CDate(xmlSONode.SelectSingleNode("TimeModified").InnerText).ToString("dd/MM/yyyy hh:mm:ss tt")
                    drReturnDataRow.Item("SalesOrderNo") = xmlSONode.SelectSingleNode("RefNumber").InnerText
                    drReturnDataRow.Item("SalesOrderCustomerFullName") = xmlSONode.SelectSingleNode("CustomerRef/FullName").InnerText
                    ' Due and ship dates are optional on an order; a missing one stays empty.
                    If Not xmlSONode.SelectSingleNode("DueDate") Is Nothing Then drReturnDataRow.Item("SalesOrderDueDate") = CDate(xmlSONode.SelectSingleNode("DueDate").InnerText).ToString("dd/MM/yyyy")
                    If Not xmlSONode.SelectSingleNode("ShipDate") Is Nothing Then drReturnDataRow.Item("SalesOrderShipDate") = CDate(xmlSONode.SelectSingleNode("ShipDate").InnerText).ToString("dd/MM/yyyy")
                    ' Subtotal and TotalAmount are copied as text, without parsing.
                    drReturnDataRow.Item("SalesOrderSubTotal") = xmlSONode.SelectSingleNode("Subtotal").InnerText
                    drReturnDataRow.Item("SalesOrderTotalAmount") = xmlSONode.SelectSingleNode("TotalAmount").InnerText
                    dsReturnDataSet.Tables("SalesOrder").Rows.Add(drReturnDataRow)
                End If
            Next
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("GetSODataSetFromXML", ex.Message)
        End Try
        Return dsReturnDataSet
    End Function

    ''' <summary>
    ''' Flattens an ItemQueryRs reply into an Item table of ListID, ItemNo (the item's FullName) and
    ''' Barcode. Only inventory, inventory assembly and service items are read, in that order, and
    ''' other item kinds in the reply are ignored. Empty input returns Nothing, and an exception
    ''' part way through is logged and returns the rows built so far.
    ''' </summary>
    Private Function GetItemDataSetFromXML(ByVal strXML As String) As DataSet
        Dim dsReturnDataSet As New DataSet
        Dim dtDataTable As New DataTable
        Dim drReturnDataRow As DataRow
        Dim xmlDoc As XmlDocument
        Dim xmlItemNodes As XmlNodeList

        Try
            If strXML.Length = 0 Then
                Return Nothing
            End If

            dtDataTable.Columns.Add(New DataColumn("ListID", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("ItemNo", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("Barcode", GetType(String)))

            dtDataTable.TableName = "Item"
            dsReturnDataSet.Tables.Add(dtDataTable)

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(strXML)
            xmlItemNodes = xmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/ItemQueryRs/ItemInventoryRet")
            For Each xmlItemNode As XmlNode In xmlItemNodes
                drReturnDataRow = dtDataTable.NewRow
                drReturnDataRow.Item("ListID") = xmlItemNode.SelectSingleNode("ListID").InnerText
                drReturnDataRow.Item("ItemNo") = xmlItemNode.SelectSingleNode("FullName").InnerText
                ''check for barcode, if not then add a ""
                Try
                    ' SelectSingleNode returns Nothing when the item has no data extension, and
                    ' reading InnerText from Nothing throws, which the inner catch turns into an
                    ' empty barcode. With several extensions, only the first DataExtValue is
                    ' taken.
                    drReturnDataRow.Item("Barcode") = xmlItemNode.SelectSingleNode("DataExtRet/DataExtValue").InnerText
                Catch ex As Exception
                    drReturnDataRow.Item("Barcode") = ""
                End Try

                dsReturnDataSet.Tables("Item").Rows.Add(drReturnDataRow)
            Next

            xmlItemNodes = xmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/ItemQueryRs/ItemInventoryAssemblyRet")
            For Each xmlItemNode As XmlNode In xmlItemNodes
                drReturnDataRow = dtDataTable.NewRow
                drReturnDataRow.Item("ListID") = xmlItemNode.SelectSingleNode("ListID").InnerText
                drReturnDataRow.Item("ItemNo") = xmlItemNode.SelectSingleNode("FullName").InnerText
                ''check for barcode, if not then add a ""
                Try
                    drReturnDataRow.Item("Barcode") = xmlItemNode.SelectSingleNode("DataExtRet/DataExtValue").InnerText
                Catch ex As Exception
                    drReturnDataRow.Item("Barcode") = ""
                End Try

                dsReturnDataSet.Tables("Item").Rows.Add(drReturnDataRow)
            Next

            xmlItemNodes = xmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/ItemQueryRs/ItemServiceRet")
            For Each xmlItemNode As XmlNode In xmlItemNodes
                drReturnDataRow = dtDataTable.NewRow
                drReturnDataRow.Item("ListID") = xmlItemNode.SelectSingleNode("ListID").InnerText
                drReturnDataRow.Item("ItemNo") = xmlItemNode.SelectSingleNode("FullName").InnerText
                ''check for barcode, if not then add a ""
                Try
                    drReturnDataRow.Item("Barcode") = xmlItemNode.SelectSingleNode("DataExtRet/DataExtValue").InnerText
                Catch ex As Exception
                    drReturnDataRow.Item("Barcode") = ""
                End Try

                dsReturnDataSet.Tables("Item").Rows.Add(drReturnDataRow)
            Next
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("GetItemDataSetFromXML", ex.Message)
        End Try
        Return dsReturnDataSet
    End Function

    ''' <summary>
    ''' Builds one SalesOrderItem row for each line that still has quantity to invoice, on each
    ''' sales order that is not fully invoiced, and looks up the barcode and item code through
    ''' QBGetSpecificItemDataset. Empty input returns Nothing. An exception outside the inner
    ''' handlers is logged and returns the rows built so far.
    ''' </summary>
    Private Function GetSOItemDataSetFromXML(ByVal strXML As String) As DataSet
        Dim dsReturnDataSet As New DataSet
        Dim drReturnDataRow As DataRow
        Dim dtDataTable As New DataTable
        Dim xmlDoc As XmlDocument
        Dim xmlSONodes As XmlNodeList

        Try
            If strXML.Length = 0 Then
                Return Nothing
            End If
            ''Add colums to datatable:
            dtDataTable.Columns.Add(New DataColumn("TxnLineID", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("SalesOrderNo", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("Barcode", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("ItemDesc", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("ItemQty", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("ItemInvoicedQty", GetType(String)))
            dtDataTable.Columns.Add(New DataColumn("ItemCode", GetType(String)))
            dtDataTable.TableName = "SalesOrderItem"
            dsReturnDataSet.Tables.Add(dtDataTable)

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(strXML)
            xmlSONodes = xmlDoc.SelectNodes("/QBXML/QBXMLMsgsRs/SalesOrderQueryRs/SalesOrderRet")

            Dim strSalesOrderNo As String
            Dim intQty As Integer
            Dim intInvoicedQty As Integer

            For Each xmlSONode As XmlNode In xmlSONodes
                If xmlSONode.SelectSingleNode("IsFullyInvoiced").InnerText.Equals("false") Then
                    ''Get details for each sales order line:
                    strSalesOrderNo = xmlSONode.SelectSingleNode("RefNumber").InnerText
                    For Each xmlSalesOrderNode As XmlNode In xmlSONode.SelectNodes("SalesOrderLineRet")
                        intQty = 0
                        intInvoicedQty = 0
                        ' CInt parses under the current culture and rounds a fractional quantity
                        ' to the nearest even whole number, so "2.5" counts as 2. Text that is not
                        ' numeric throws and ends the parse.
                        intQty = CInt(xmlSalesOrderNode.SelectSingleNode("Quantity").InnerText)
                        ' The test below keeps a line when Invoiced is below Quantity or equals 0.
                        ' Quantity 5 with Invoiced 2 is kept, Quantity 5 with Invoiced 5 is
                        ' skipped, and Quantity 0 with Invoiced 0 is kept through the second
                        ' clause.
                        intInvoicedQty = CInt(xmlSalesOrderNode.SelectSingleNode("Invoiced").InnerText)
                        'Only one selected for Picking: If not invoiced = Quantity
                        ''If invoiced = Quantity, so therefore should not be added, as it probably has already been invoiced
                        If intInvoicedQty < intQty Or (intInvoicedQty = 0) Then
                            ''Add to datatable
                            drReturnDataRow = dtDataTable.NewRow
                            drReturnDataRow.Item("TxnLineID") = xmlSalesOrderNode.SelectSingleNode("TxnLineID").InnerText
                            drReturnDataRow.Item("SalesOrderNo") = strSalesOrderNo

                            Dim dsItemDataSet As New DataSet
                            ''Lookup listID to obtain Item Bar code:
                            dsItemDataSet = QBGetSpecificItemDataset(xmlSalesOrderNode.SelectSingleNode("ItemRef/FullName").InnerText)
                            Try
                                For Each drNewItem As DataRow In dsItemDataSet.Tables(0).Rows
                                    ' The name filter matches by substring, so only an item whose
                                    ' FullName equals the line's ItemRef exactly supplies the
                                    ' barcode and the code. Without an exact match, both stay
                                    ' unset.
                                    If drNewItem("ItemNo").ToString.Equals(xmlSalesOrderNode.SelectSingleNode("ItemRef/FullName").InnerText) Then
                                        drReturnDataRow.Item("Barcode") = drNewItem("Barcode")
                                        drReturnDataRow.Item("ItemCode") = drNewItem("ItemNo")
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                drReturnDataRow.Item("Barcode") = ""
                            End Try

                            Try
                                ' Desc is optional on a line, and a missing node gives an empty
                                ' description.
                                If Not xmlSalesOrderNode.SelectSingleNode("Desc") Is Nothing Then
                                    drReturnDataRow.Item("ItemDesc") = xmlSalesOrderNode.SelectSingleNode("Desc").InnerText
                                Else
                                    drReturnDataRow.Item("ItemDesc") = ""
                                End If
                            Catch ex As Exception
                                drReturnDataRow.Item("ItemDesc") = ""
                            End Try

                            ' Quantity and Invoiced are stored as the reply's original text, not
                            ' as the CInt values used in the test above.
                            drReturnDataRow.Item("ItemQty") = xmlSalesOrderNode.SelectSingleNode("Quantity").InnerText
                            drReturnDataRow.Item("ItemInvoicedQty") = xmlSalesOrderNode.SelectSingleNode("Invoiced").InnerText
                            dsReturnDataSet.Tables("SalesOrderItem").Rows.Add(drReturnDataRow)
                        End If
                    Next
                End If
            Next
        Catch ex As System.Exception
            Call clsUtility.WriteToLogFile("GetSODataSetFromXML", ex.Message)
        End Try
        Return dsReturnDataSet
    End Function

    ''' <summary>
    ''' Creates an invoice for the customer.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function QBCreateInvoice() As Boolean
        ' Builds one InvoiceAdd for strCustomerName with one InvoiceLineAdd per dtItems row, each
        ' linked by TxnID and TxnLineID to the sales order line it bills, and sends it through
        ' QBpost. Returns False when the reply contains "Error" or an exception occurs, which is
        ' logged.
        Dim strXMLToSend As String = ""
        Dim strResponse As String = ""
        Dim xmlDoc As New XmlDocument
        QBCreateInvoice = True
        Try
            ''Make the qbxml Root Node <QBXML></QBXML>
            Dim objQBXMLNode As XmlNode
            objQBXMLNode = xmlDoc.CreateElement("QBXML")
            xmlDoc.AppendChild(objQBXMLNode)

            ''Make the last msgs rs tag <QBXMLMsgsRs></QBXMLMsgsRs>
            Dim objQBXMLMsgsRq As XmlNode
            objQBXMLMsgsRq = xmlDoc.CreateElement("QBXMLMsgsRq")
            objQBXMLNode.AppendChild(objQBXMLMsgsRq)
            ''Create the onError attribute:
            Dim objQBonError As XmlAttribute
            objQBonError = xmlDoc.CreateAttribute("onError")
            objQBonError.InnerText = "stopOnError"
            objQBXMLMsgsRq.Attributes.SetNamedItem(objQBonError)

            Dim objQBInvoiceAddRq As XmlNode
            objQBInvoiceAddRq = xmlDoc.CreateElement("InvoiceAddRq")
            objQBXMLMsgsRq.AppendChild(objQBInvoiceAddRq)

            Dim objrequestID As XmlAttribute
            objrequestID = xmlDoc.CreateAttribute("requestID")
            objrequestID.InnerText = "0"
            objQBInvoiceAddRq.Attributes.SetNamedItem(objrequestID)

            Dim objQBInvoiceAdd As XmlNode
            objQBInvoiceAdd = xmlDoc.CreateElement("InvoiceAdd")
            objQBInvoiceAddRq.AppendChild(objQBInvoiceAdd)

            Dim objQBCustomerRef As XmlNode
            objQBCustomerRef = xmlDoc.CreateElement("CustomerRef")
            objQBInvoiceAdd.AppendChild(objQBCustomerRef)

            Dim objQBCustomerRefFullName As XmlNode
            objQBCustomerRefFullName = xmlDoc.CreateElement("FullName")
            objQBCustomerRefFullName.InnerText = strCustomerName
            objQBCustomerRef.AppendChild(objQBCustomerRefFullName)

            Dim objIsToBePrinted As XmlNode
            objIsToBePrinted = xmlDoc.CreateElement("IsToBePrinted")
            ' Setting IsToBePrinted to true marks the new invoice for printing in QuickBooks.
            objIsToBePrinted.InnerText = "true"
            objQBInvoiceAdd.AppendChild(objIsToBePrinted)

            Dim drItemLine As DataRow
            For Each drItemLine In dtItems.Rows
                Dim objQBInvoiceLineAdd As XmlNode
                ''Create the InvoiceLineAdd node
                objQBInvoiceLineAdd = xmlDoc.CreateElement("InvoiceLineAdd")
                objQBInvoiceAdd.AppendChild(objQBInvoiceLineAdd)

                Dim objItemQuantity As XmlNode
                objItemQuantity = xmlDoc.CreateElement("Quantity")
                ' The quantity goes out as the stored text with no parsing, so it must already be
                ' a value QuickBooks accepts.
                objItemQuantity.InnerText = CStr(drItemLine.Item("ItemQuantity"))
                objQBInvoiceLineAdd.AppendChild(objItemQuantity)

                Dim objLinkToTxn As XmlNode
                objLinkToTxn = xmlDoc.CreateElement("LinkToTxn")
                objQBInvoiceLineAdd.AppendChild(objLinkToTxn)

                Dim objTxnID As XmlNode
                objTxnID = xmlDoc.CreateElement("TxnID")
                ' Every line links to the same sales order ID, which NewInvoice set.
                objTxnID.InnerText = strSalesOrderTxnID
                objLinkToTxn.AppendChild(objTxnID)

                Dim objTxnLineID As XmlNode
                objTxnLineID = xmlDoc.CreateElement("TxnLineID")
                objTxnLineID.InnerText = CStr(drItemLine.Item("ItemTxnLineID"))
                objLinkToTxn.AppendChild(objTxnLineID)


            Next

            strXMLToSend = "<?xml version=""1.0"" ?><?qbxml version=""6.1""?>" + xmlDoc.InnerXml
            ' If QBpost throws, the catch below logs the exception and the function returns False.
            strResponse = QBpost(strXMLToSend)
            ''Check for errors:
            If strResponse.Contains("Error") Then
                MessageBox.Show(strResponse)
                QBCreateInvoice = False
            End If
        Catch ex As System.Exception
            clsUtility.WriteToLogFile("QBCreateInvoice", ex.Message)
            QBCreateInvoice = False
        End Try
    End Function

    ''' <summary>
    ''' Adds an invoice message - that is in settings:
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub QBAddCustomerMessage()
        ' Sends a CustomerMsgAdd request. The reply is kept in strResponse but never checked, and
        ' with no Try here, an exception rethrown by QBpost reaches the caller.
        Dim objXMLBuilder As StringBuilder = New StringBuilder
        Dim strResponse As String
        With objXMLBuilder
            .Append("<?xml version=""1.0"" ?>")
            .Append("<?qbxml version=""6.1""?>")
            .Append("<QBXML>")
            .Append("<QBXMLMsgsRq onError=""continueOnError"">")
            .Append("<CustomerMsgAddRq requestID=""2"">")
            .Append("<CustomerMsgAdd>")
            .Append("<Name>")
            .Append("</Name>")
            .Append("<IsActive>true</IsActive>")
            .Append("</CustomerMsgAdd>")
            .Append("</CustomerMsgAddRq>")
            .Append("</QBXMLMsgsRq>")
            .Append("</QBXML>")

        End With
        strResponse = QBpost(objXMLBuilder.ToString())
    End Sub

    ''' <summary>
    ''' The quantity is stored as text, and nothing here checks it.
    ''' </summary>
    Private Function AddItem(ByVal strItemTxnLineID As String, ByVal strQuantity As String) As Boolean
        ' Adds one row to dtItems, whose columns NewInvoice must already have created through
        ' CreateDatatable. If that fails, the message is shown and False is returned, which makes
        ' NewInvoice stop.
        AddItem = False
        Try
            ''Add to collection:
            Dim dr As DataRow = dtItems.NewRow
            dr.Item("ItemTxnLineID") = strItemTxnLineID
            dr.Item("ItemQuantity") = strQuantity
            dtItems.Rows.Add(dr)
            AddItem = True
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MessageBox.Show(ex.Message)
            End If
            AddItem = False
        End Try
    End Function

    ''' <summary>
    ''' Adds the two String columns that AddItem fills and QBCreateInvoice reads. Exceptions go only
    ''' to the debug output and are not passed on, so NewInvoice carries on either way.
    ''' </summary>
    Private Sub CreateDatatable()
        Try
            dtItems.Columns.Add(New DataColumn("ItemQuantity", GetType(String)))
            dtItems.Columns.Add(New DataColumn("ItemTxnLineID", GetType(String)))
        Catch ex As System.Exception
            Debug.WriteLine(ex.Source & ":" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every request opens its own connection and session and closes both before returning, so
    ''' nothing is kept between calls. On an exception the message is shown and the exception is
    ''' passed on, so the caller counts the request as failed.
    ''' </summary>
    Private Function QBpost(ByVal strXMLRequest As String) As String
        Dim objQuickbooksApp As RequestProcessor2 = New RequestProcessor2Class
        Dim strResponse As String = ""
        ' Stays empty unless BeginSession succeeds, which is how the Finally block knows whether
        ' there is a session to end.
        Dim strTicket As String = ""

        Try
            ' OpenConnection gets an empty application ID and the application name held in
            ' gApplicationFolderName.
            objQuickbooksApp.OpenConnection("", gApplicationFolderName)

            ''Set file type to ready for multi-user read/write
            ' qbFileOpenDoNotCare accepts the company file in whatever single- or multi-user mode
            ' it is already open in.
            strTicket = objQuickbooksApp.BeginSession(gStrQBFile, QBFileMode.qbFileOpenDoNotCare)
            ''Call Quickbooks:
            strResponse = objQuickbooksApp.ProcessRequest(strTicket, strXMLRequest)
        Catch ex As System.Exception
            If ex.Message.Trim.Length > 0 Then
                MsgBox(ex.Message)
            End If
            ' Throw without an argument rethrows the same exception with its stack trace, and the
            ' Finally block below still closes the session and connection on the way out.
            Throw
        Finally
            ''Close the qbXMLRP connection with QuickBooks
            ' Runs even when BeginSession or ProcessRequest throws. A session that began is ended
            ' before the connection is closed.
            If strTicket <> "" Then objQuickbooksApp.EndSession(strTicket)
            objQuickbooksApp.CloseConnection()
        End Try
        ' Returns the reply unchanged, and each caller decides whether it holds an error.
        Return strResponse
    End Function
End Class
