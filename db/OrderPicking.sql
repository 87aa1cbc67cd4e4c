-- Order Picking Manager database: the tables the program reads and writes in SQL Server.
CREATE TABLE dbo.SalesOrder (
    SalesOrderID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SalesOrderNo nvarchar(50) NULL,
    SalesOrderCreatedDate nvarchar(50) NULL,
    SalesOrderModifiedDate nvarchar(50) NULL,
    SalesOrderCustomerFullName nvarchar(255) NULL,
    SalesOrderDueDate nvarchar(50) NULL,
    SalesOrderShipDate nvarchar(50) NULL,
    SalesOrderSubTotal nvarchar(50) NULL,
    SalesOrderTotalAmount nvarchar(50) NULL,
    SalesOrderTxnID nvarchar(50) NULL,
    SalesOrderIsOpen nvarchar(10) NULL
)
GO
CREATE TABLE dbo.SalesOrderDetail (
    SalesOrderDetailID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SalesOrderID int NULL,
    SalesOrderNo nvarchar(50) NULL,
    ItemNo nvarchar(255) NULL,
    ItemCode nvarchar(255) NULL,
    ItemDescription nvarchar(4000) NULL,
    ItemQty nvarchar(50) NULL,
    ItemActualQty nvarchar(50) NULL,
    DateStamp nvarchar(50) NULL,
    ItemTxnID nvarchar(50) NULL,
    ItemInvoicedQty nvarchar(50) NULL
)
GO
CREATE TABLE dbo.SalesOrderDetailTransaction (
    SalesOrderDetailTransactionID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ForSalesOrderID int NULL,
    ForSalesOrderNo nvarchar(50) NULL,
    TransactionDate nvarchar(50) NULL,
    ItemBarcode nvarchar(255) NULL,
    OrderedQty nvarchar(50) NULL,
    ShipQty nvarchar(50) NULL,
    ItemDesc nvarchar(4000) NULL,
    InvoicedQty nvarchar(50) NULL
)
GO
CREATE TABLE dbo.SalesOrderStatus (
    IsGetDataFromDeviceRequired nvarchar(10) NULL
)
GO
