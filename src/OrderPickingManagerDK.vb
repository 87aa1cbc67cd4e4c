Imports System.Data.SqlClient

Namespace OrderPickingManagerDK

    ''' <summary>
    ''' The local sales order headers. SalesOrderDataAdapter.Fill puts them in the SalesOrder table,
    ''' the first table of the set.
    ''' </summary>
    Public Class SalesOrderDataSet
        Inherits DataSet

        Public Sub New()
            Me.DataSetName = "SalesOrderDataSet"
        End Sub
    End Class

    ''' <summary>
    ''' Reads the SalesOrder table of the database that gConnectionString names.
    ''' </summary>
    Public Class SalesOrderDataAdapter

        Public Function Fill(ByVal dataSet As SalesOrderDataSet) As Integer
            Dim adapter As New SqlDataAdapter("SELECT SalesOrderID, SalesOrderNo, SalesOrderCreatedDate, SalesOrderModifiedDate, SalesOrderCustomerFullName, SalesOrderDueDate, SalesOrderShipDate, SalesOrderSubTotal, SalesOrderTotalAmount, SalesOrderTxnID, SalesOrderIsOpen FROM SalesOrder", gConnectionString)

            Try
                Return adapter.Fill(dataSet, "SalesOrder")
            Finally
                adapter.Dispose()
            End Try
        End Function

    End Class

End Namespace
