' Stand-in for QuickBooks' qbXML request processor (QBXMLRP2Lib): instead of QuickBooks, it answers the
' program's qbXML requests from an XML company file (*.qbw, see Sample.qbw) holding the items and
' transactions in response shape. Each request reads the file and writes it back when it changes it.
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace QBXMLRP2Lib

    Public Enum QBFileMode
        qbFileOpenSingleUser = 0
        qbFileOpenMultiUser = 1
        qbFileOpenDoNotCare = 2
    End Enum

    Public Interface RequestProcessor2
        Sub OpenConnection(appID As String, appName As String)
        Function BeginSession(qbFileName As String, reqFileMode As QBFileMode) As String
        Function ProcessRequest(ticket As String, inputRequest As String) As String
        Sub EndSession(ticket As String)
        Sub CloseConnection()
    End Interface

    Public Class RequestProcessor2Class
        Implements RequestProcessor2

        Private Const ItemPaths As String = "/QBCompany/ItemInventoryRet | /QBCompany/ItemInventoryAssemblyRet | /QBCompany/ItemServiceRet"
        Private strTicket As String
        Private strFile As String
        Private xmlCompany As XmlDocument

        ''' <summary>
        ''' This stub does nothing here and ignores both arguments, whereas the QuickBooks processor
        ''' connects to QuickBooks at this point.
        ''' </summary>
        Public Sub OpenConnection(appID As String, appName As String) Implements RequestProcessor2.OpenConnection
        End Sub

        ''' <summary>
        ''' The file mode is ignored and the file is only checked for existence, whereas QuickBooks
        ''' opens the company file in the requested mode.
        ''' </summary>
        Public Function BeginSession(qbFileName As String, reqFileMode As QBFileMode) As String Implements RequestProcessor2.BeginSession
            If Not File.Exists(qbFileName) Then Throw New FileNotFoundException("Could not open the company file " & qbFileName, qbFileName)
            strFile = qbFileName
            strTicket = Guid.NewGuid().ToString("B")
            Return strTicket
        End Function

        Public Sub EndSession(ticket As String) Implements RequestProcessor2.EndSession
            strTicket = Nothing
        End Sub

        Public Sub CloseConnection() Implements RequestProcessor2.CloseConnection
            strTicket = Nothing
        End Sub

        Public Function ProcessRequest(ticket As String, inputRequest As String) As String Implements RequestProcessor2.ProcessRequest
            If ticket Is Nothing OrElse ticket <> strTicket Then Throw New InvalidOperationException("The session ticket is not valid.")
            Dim xmlRequest As New XmlDocument
            xmlRequest.LoadXml(inputRequest)
            xmlCompany = New XmlDocument
            xmlCompany.Load(strFile)
            Dim xmlResponse As New XmlDocument
            Dim xmlMsgsRs As XmlNode = xmlResponse.AppendChild(xmlResponse.CreateElement("QBXML")).AppendChild(xmlResponse.CreateElement("QBXMLMsgsRs"))
            Dim xmlMsgsRq As XmlElement = CType(xmlRequest.SelectSingleNode("/QBXML/QBXMLMsgsRq"), XmlElement)
            Dim blnChanged As Boolean = False
            For Each xmlRq As XmlElement In xmlMsgsRq.SelectNodes("*")
                Dim xmlRs As XmlElement = xmlResponse.CreateElement(Left(xmlRq.Name, xmlRq.Name.Length - 2) & "Rs")
                If xmlRq.HasAttribute("requestID") Then xmlRs.SetAttribute("requestID", xmlRq.GetAttribute("requestID"))
                xmlMsgsRs.AppendChild(xmlRs)
                Dim xmlRet As New List(Of XmlNode)
                Try
                    blnChanged = Answer(xmlRq, xmlRet) Or blnChanged
                    For Each xmlNode As XmlNode In xmlRet
                        xmlRs.AppendChild(xmlResponse.ImportNode(xmlNode, True))
                    Next
                    If xmlRet.Count > 0 Then
                        SetStatus(xmlRs, "0", "Info", "Status OK")
                    Else
                        SetStatus(xmlRs, "1", "Info", "A query request did not find a matching object.")
                    End If
                Catch ex As Exception
                    ' Every failure gets status 3000 in this stub, whereas QuickBooks reports a
                    ' distinct status code for each kind of error.
                    SetStatus(xmlRs, "3000", "Error", ex.Message)
                    If xmlMsgsRq.GetAttribute("onError") = "stopOnError" Then Exit For
                End Try
            Next
            If blnChanged Then xmlCompany.Save(strFile)
            Return "<?xml version=""1.0"" ?>" & xmlResponse.OuterXml
        End Function

        Private Sub SetStatus(xmlRs As XmlElement, strCode As String, strSeverity As String, strMessage As String)
            xmlRs.SetAttribute("statusCode", strCode)
            xmlRs.SetAttribute("statusSeverity", strSeverity)
            xmlRs.SetAttribute("statusMessage", strMessage)
        End Sub

        ''' <summary>
        ''' Carries out one request, putting the nodes to return into xmlRet. Returns True when the
        ''' company file changed. Checks come first, so a request that fails (throws) changes no transaction.
        ''' </summary>
        Private Function Answer(xmlRq As XmlElement, xmlRet As List(Of XmlNode)) As Boolean
            Select Case xmlRq.Name
                Case "SalesOrderQueryRq"
                    ' Only the first ten characters, the day part, are compared, so the time of
                    ' day in the filter and in TimeModified is ignored; QuickBooks compares the
                    ' full date and time.
                    Dim strFrom As String = Left(Text(xmlRq, "ModifiedDateRangeFilter/FromModifiedDate"), 10)
                    Dim strTo As String = Left(Text(xmlRq, "ModifiedDateRangeFilter/ToModifiedDate"), 10)
                    For Each xmlOrder As XmlNode In xmlCompany.SelectNodes("/QBCompany/SalesOrderRet")
                        Dim strDay As String = Left(Text(xmlOrder, "TimeModified"), 10)
                        If (strFrom = "" OrElse strDay >= strFrom) AndAlso (strTo = "" OrElse strDay <= strTo) Then
                            xmlRet.Add(xmlOrder.CloneNode(True))
                        End If
                    Next
                    Return False

                Case "ItemQueryRq"
                    Dim strName As String = Text(xmlRq, "NameFilter/Name")
                    Dim lstOwners As List(Of String) = xmlRq.SelectNodes("OwnerID").Cast(Of XmlNode).Select(Function(x) x.InnerText).ToList()
                    For Each xmlItem As XmlNode In xmlCompany.SelectNodes(ItemPaths)
                        ' The program's name filter always matches with Contains.
                        If Text(xmlItem, "FullName").IndexOf(strName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                            Dim xmlCopy As XmlNode = xmlItem.CloneNode(True)
                            For Each xmlExt As XmlNode In xmlCopy.SelectNodes("DataExtRet").Cast(Of XmlNode).ToList()
                                If Not lstOwners.Contains(Text(xmlExt, "OwnerID")) Then xmlCopy.RemoveChild(xmlExt)
                            Next
                            xmlRet.Add(xmlCopy)
                        End If
                    Next
                    Return False

                Case "InvoiceAddRq"
                    Dim xmlAdd As XmlNode = xmlRq.SelectSingleNode("InvoiceAdd")
                    Dim strCustomer As String = Text(xmlAdd, "CustomerRef/FullName")
                    Dim xmlInvoice As XmlNode = NewTxn("InvoiceRet")
                    For Each xmlField As XmlNode In xmlAdd.SelectNodes("CustomerRef | IsToBePrinted")
                        xmlInvoice.AppendChild(xmlCompany.ImportNode(xmlField, True))
                    Next
                    For Each xmlLineAdd As XmlNode In xmlAdd.SelectNodes("InvoiceLineAdd")
                        Dim xmlOrder As XmlNode = FindTxn("SalesOrderRet", Text(xmlLineAdd, "LinkToTxn/TxnID"))
                        Dim xmlOrderLine As XmlNode = FindLine(xmlOrder, Text(xmlLineAdd, "LinkToTxn/TxnLineID"))
                        If Text(xmlOrder, "CustomerRef/FullName") <> strCustomer Then Throw New Exception("Sales order " & Text(xmlOrder, "RefNumber") & " is not for customer """ & strCustomer & """.")
                        ' Invoice lines here carry only the item, description, quantity and link,
                        ' whereas QuickBooks also fills in rates and amounts and totals the
                        ' invoice.
                        Dim xmlLine As XmlNode = xmlInvoice.AppendChild(xmlCompany.CreateElement("InvoiceLineRet"))
                        AddText(xmlLine, "TxnLineID", NewID())
                        For Each xmlField As XmlNode In xmlOrderLine.SelectNodes("ItemRef | Desc")
                            xmlLine.AppendChild(xmlField.CloneNode(True))
                        Next
                        AddText(xmlLine, "Quantity", Num(Text(xmlLineAdd, "Quantity")).ToString(CultureInfo.InvariantCulture))
                        xmlLine.AppendChild(xmlCompany.ImportNode(xmlLineAdd.SelectSingleNode("LinkToTxn"), True))
                    Next
                    For Each xmlLine As XmlNode In xmlInvoice.SelectNodes("InvoiceLineRet")
                        AddInvoiced(xmlLine, 1)
                    Next
                    xmlRet.Add(xmlCompany.DocumentElement.AppendChild(xmlInvoice))
                    Return True

                Case "PurchaseOrderAddRq"
                    Dim xmlOrder As XmlNode = NewTxn("PurchaseOrderRet")
                    For Each xmlField As XmlNode In xmlRq.SelectSingleNode("PurchaseOrderAdd").ChildNodes
                        If xmlField.Name = "PurchaseOrderLineAdd" Then
                            Dim strItem As String = Text(xmlField, "ItemRef/FullName")
                            If Not xmlCompany.SelectNodes(ItemPaths).Cast(Of XmlNode).Any(Function(x) Text(x, "FullName") = strItem) Then Throw New Exception("There is no item """ & strItem & """.")
                            Dim xmlLine As XmlNode = xmlOrder.AppendChild(xmlCompany.CreateElement("PurchaseOrderLineRet"))
                            AddText(xmlLine, "TxnLineID", NewID())
                            For Each xmlLineField As XmlNode In xmlField.ChildNodes
                                xmlLine.AppendChild(xmlCompany.ImportNode(xmlLineField, True))
                            Next
                        Else
                            xmlOrder.AppendChild(xmlCompany.ImportNode(xmlField, True))
                        End If
                    Next
                    xmlRet.Add(xmlCompany.DocumentElement.AppendChild(xmlOrder))
                    Return True

                Case "TxnDelRq"
                    If Text(xmlRq, "TxnDelType") <> "Invoice" Then Throw New Exception("TxnDelType " & Text(xmlRq, "TxnDelType") & " is not supported.")
                    Dim xmlInvoice As XmlNode = FindTxn("InvoiceRet", Text(xmlRq, "TxnID"))
                    For Each xmlLine As XmlNode In xmlInvoice.SelectNodes("InvoiceLineRet")
                        AddInvoiced(xmlLine, -1)
                    Next
                    xmlCompany.DocumentElement.RemoveChild(xmlInvoice)
                    xmlRet.Add(xmlRq.SelectSingleNode("TxnDelType"))
                    xmlRet.Add(xmlRq.SelectSingleNode("TxnID"))
                    Dim xmlTimeDeleted As XmlNode = xmlCompany.CreateElement("TimeDeleted")
                    xmlTimeDeleted.InnerText = TimeNow()
                    xmlRet.Add(xmlTimeDeleted)
                    Return True

                Case Else
                    Throw New Exception(xmlRq.Name & " is not supported.")
            End Select
        End Function

        ''' <summary>
        ''' Adds (intSign 1) or takes back (intSign -1) an invoice line's quantity on the sales order
        ''' line it links to, then marks that order fully invoiced or not and modified now.
        ''' </summary>
        Private Sub AddInvoiced(xmlInvoiceLine As XmlNode, intSign As Integer)
            Dim xmlOrder As XmlNode = FindTxn("SalesOrderRet", Text(xmlInvoiceLine, "LinkToTxn/TxnID"))
            Dim xmlInvoiced As XmlNode = FindLine(xmlOrder, Text(xmlInvoiceLine, "LinkToTxn/TxnLineID")).SelectSingleNode("Invoiced")
            xmlInvoiced.InnerText = (Num(xmlInvoiced.InnerText) + intSign * Num(Text(xmlInvoiceLine, "Quantity"))).ToString(CultureInfo.InvariantCulture)
            Dim blnFull As Boolean = xmlOrder.SelectNodes("SalesOrderLineRet").Cast(Of XmlNode).All(Function(x) Num(Text(x, "Invoiced")) >= Num(Text(x, "Quantity")))
            xmlOrder.SelectSingleNode("IsFullyInvoiced").InnerText = If(blnFull, "true", "false")
            xmlOrder.SelectSingleNode("TimeModified").InnerText = TimeNow()
        End Sub

        Private Function FindTxn(strRet As String, strTxnID As String) As XmlNode
            For Each xmlTxn As XmlNode In xmlCompany.SelectNodes("/QBCompany/" & strRet)
                If Text(xmlTxn, "TxnID") = strTxnID Then Return xmlTxn
            Next
            Throw New Exception("There is no " & Left(strRet, strRet.Length - 3) & " with TxnID """ & strTxnID & """.")
        End Function

        Private Function FindLine(xmlOrder As XmlNode, strTxnLineID As String) As XmlNode
            For Each xmlLine As XmlNode In xmlOrder.SelectNodes("SalesOrderLineRet")
                If Text(xmlLine, "TxnLineID") = strTxnLineID Then Return xmlLine
            Next
            Throw New Exception("Sales order " & Text(xmlOrder, "RefNumber") & " has no line with TxnLineID """ & strTxnLineID & """.")
        End Function

        ''' <summary>
        ''' A new transaction node with a new TxnID, created and modified now.
        ''' </summary>
        Private Function NewTxn(strRet As String) As XmlNode
            Dim xmlTxn As XmlNode = xmlCompany.CreateElement(strRet)
            AddText(xmlTxn, "TxnID", NewID())
            AddText(xmlTxn, "TimeCreated", TimeNow())
            AddText(xmlTxn, "TimeModified", TimeNow())
            Return xmlTxn
        End Function

        ''' <summary>
        ''' Numbers TxnIDs and TxnLineIDs from the company file's NextID counter.
        ''' </summary>
        Private Function NewID() As String
            Dim intNext As Integer = CInt(Val(xmlCompany.DocumentElement.GetAttribute("NextID")))
            xmlCompany.DocumentElement.SetAttribute("NextID", CStr(intNext + 1))
            Return Hex(intNext) & "-" & CLng((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds)
        End Function

        Private Shared Function TimeNow() As String
            Return Date.Now.ToString("s", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Num(strNumber As String) As Decimal
            Return Decimal.Parse(strNumber, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Text(xmlNode As XmlNode, strPath As String) As String
            Dim xmlFound As XmlNode = xmlNode.SelectSingleNode(strPath)
            Return If(xmlFound Is Nothing, "", xmlFound.InnerText)
        End Function

        ''' <summary>
        ''' Appends an element holding strText to xmlParent and returns it.
        ''' </summary>
        Private Shared Function AddText(xmlParent As XmlNode, strName As String, strText As String) As XmlNode
            Dim xmlElement As XmlNode = xmlParent.AppendChild(xmlParent.OwnerDocument.CreateElement(strName))
            xmlElement.InnerText = strText
            Return xmlElement
        End Function
    End Class
End Namespace
