-- Stand-in for the handheld's SQL CE database: the SQLite schema of the device's OrderPicking.sdf,
-- holding the columns the program sends to the device and reads back from it.
CREATE TABLE SalesOrder (
    SalesOrderID INTEGER,
    SalesOrderNo TEXT,
    SalesOrderCustomerFullName TEXT,
    SalesOrderTotalAmount TEXT,
    SalesOrderTxnID TEXT
);
CREATE TABLE SalesOrderDetail (
    SalesOrderDetailID INTEGER,
    SalesOrderNo TEXT,
    SalesOrderID INTEGER,
    ItemNo TEXT,
    ItemCode TEXT,
    ItemDescription TEXT,
    ItemQty TEXT,
    ItemActualQty TEXT,
    DateStamp TEXT,
    ItemInvoicedQty TEXT
);
