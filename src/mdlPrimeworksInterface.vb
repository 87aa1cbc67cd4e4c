Option Strict On
Option Explicit On

Imports Primeworks.DesktopSqlCe
Imports Primeworks.DesktopSqlCe.SqlCeCommand

Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Data

Module mdlPrimeworksInterface

    Public Function openSqlCeConnection(ByVal strConn As String) As Object

        Dim objsqlCeConn As SqlCeConnection = Nothing
        Try
            Dim license As New Primeworks.DesktopSqlCe.License("Valtatia PTY LTD", "YOUR-LICENSE-KEY")

            ' create an instance of the engine and 
            '     set the connection string
            objsqlCeConn = New SqlCeConnection(strConn)
            objsqlCeConn.License = license

            ' open the database
            objsqlCeConn.Open()

        Catch ex As Exception
            MsgBox("openSqlCeConnection() : " & ex.Message)
            ' A connection that did not open is released, not handed on.
            If objsqlCeConn IsNot Nothing Then objsqlCeConn.Dispose()
            objsqlCeConn = Nothing
        End Try
        Return objsqlCeConn
    End Function 'openSqlCeConnection

    Public Function closeSqlCeConnection(ByRef sqlCeConn As SqlCeConnection) As Object
        Try

            ' close the database
            sqlCeConn.Close()
            sqlCeConn.Dispose()

        Catch ex As Exception
            MsgBox("closeSqlCeConnection() : " & ex.Message)
        End Try

        Return sqlCeConn

    End Function

    Public Function readTable(ByRef sqlCeConn As SqlCeConnection, ByVal tableName As String) As DataSet
        Dim objDataSet As DataSet = New DataSet()
        Try
            ' create an instance of the database class 
            ' and load the databases schema.
            '     - The LoadSchema() call will grab the
            '      databases schema through the Interop 
            '      logic. This will return the primary
            '      keys, sizes, etc of the database.

            ' NOTE: You should cache the SqlCeDatabase 
            ' however and not create a new one every 
            ' time as this does hit performance.

            Dim db As SqlCeDatabase = sqlCeConn.SqlCeDatabase()
            db.LoadSchema()

            'Perform the required Database operations.
            objDataSet = New DataSet()

            ' create the command that grabs all of the data
            ' using a little SQL. (There should never be a 
            ' need to read the tables directly as you loose 
            ' most of the speed gains of using this database!
            Dim data As SqlCeDataAdapter = New SqlCeDataAdapter(("SELECT * FROM " + tableName), sqlCeConn)

            ' fill up the dset
            data.Fill(objDataSet, tableName)

        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return objDataSet
    End Function

    Public Function clearTable(ByRef sqlCeConn As SqlCeConnection, ByVal tableName As String) As DataSet
        Dim objDataSet As DataSet = New DataSet()
        Dim comRead As SqlCeCommand = Nothing

        Try
            comRead = New SqlCeCommand()
            comRead.CommandText = ("DELETE FROM " + tableName)
            comRead.Connection = sqlCeConn
            comRead.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return objDataSet
    End Function

    Public Function executeNonQuery(ByRef sqlceConn As SqlCeConnection, ByVal strSql As String) As Boolean
        Dim blnResult As Boolean = True
        Dim comRead As SqlCeCommand = Nothing

        Try
            comRead = New SqlCeCommand
            comRead.CommandText = strSql
            comRead.Connection = sqlceConn

            comRead.ExecuteNonQuery()

        Catch ex As Exception
            blnResult = False
            MsgBox("executeNonQuery() : " & ex.Message)
        Finally
            If comRead IsNot Nothing Then comRead.Dispose()
        End Try
        Return blnResult

    End Function

    Public Function executeScalar(ByRef sqlceConn As SqlCeConnection, ByVal strsql As String) As Object
        Dim objdata As SqlCeCommand
        Dim objres As Object = Nothing
        objdata = Nothing

        Try
            objdata = New SqlCeCommand
            objdata.CommandText = strsql
            objdata.Connection = sqlceConn
            objres = objdata.ExecuteScalar()

        Catch ex As Exception
            MsgBox("executeScalar() : " & ex.Message)
        End Try
        Return objres
    End Function

    Public Function returnDataset(ByRef sqlCeConn As SqlCeConnection, ByVal strSql As String) As DataSet
        Dim objDataSet As DataSet = New DataSet("Table")
        Try
            ' create an instance of the database class 
            ' and load the databases schema.
            '     - The LoadSchema() call will grab the
            '      databases schema through the Interop 
            '      logic. This will return the primary
            '      keys, sizes, etc of the database.

            ' NOTE: You should cache the SqlCeDatabase 
            ' however and not create a new one every 
            ' time as this does hit performance.

            Dim db As SqlCeDatabase = sqlCeConn.SqlCeDatabase()
            db.LoadSchema()

            'Perform the required Database operations.
            objDataSet = New DataSet()

            ' create the command that grabs all of the data
            ' using a little SQL. (There should never be a 
            ' need to read the tables directly as you loose 
            ' most of the speed gains of using this database!
            Dim data As SqlCeDataAdapter = New SqlCeDataAdapter(strSql, sqlCeConn)

            ' fill up the dataset
            data.Fill(objDataSet, "Table")

        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return objDataSet
    End Function

    Public Function checkDatabaseExists(ByVal strConn As String) As Boolean
        Dim blnExists As Boolean = False
        Try
            Dim arrCReturn() As String
            arrCReturn = Split(strConn, "=")
            Dim strDbExists As String = arrCReturn(1)
            If mdlStartUp.x_rapi.DeviceFileExists(strDbExists) Then
                blnExists = True
            End If
        Catch ex As Exception
            MsgBox("checkDatabaseExists() : " & ex.Message)
        End Try

        Return blnExists
    End Function

    Public Sub SQLCEExecuteNonQuery(ByVal strConnectionString As String, ByVal strQuery As String)
        Dim objSQLConnection As SqlCeConnection = Nothing
        Dim objSQLCommand As SqlCeCommand = Nothing
        Try
            Dim license As New Primeworks.DesktopSqlCe.License("Valtatia PTY LTD", "YOUR-LICENSE-KEY")

            ' create connection
            objSQLConnection = New SqlCeConnection(strConnectionString)
            objSQLConnection.License = license
            objSQLConnection.Open()

            ' create command
            objSQLCommand = New SqlCeCommand(strQuery, objSQLConnection)
            objSQLCommand.ExecuteNonQuery()

        Catch ex As Primeworks.DesktopSqlCe.SqlCeException
            MessageBox.Show(ex.Message, "SQLCE Exception")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception")
        Finally
            ' dispose the command properly
            If objSQLCommand IsNot Nothing Then objSQLCommand.Dispose()
            ' close the embedded connection object
            If objSQLConnection IsNot Nothing Then objSQLConnection.Close()
        End Try
    End Sub

    Public Function FillDeviceDatabase(ByVal strSQLConnectionString As String, ByVal strSQLCEConnectionString As String, ByVal strDeviceTable As String, ByVal strSQLQuery As String) As Boolean
        Dim blnFillResult As Boolean = True
        Dim objSQLConnection As SqlCeConnection = Nothing
        Dim license As New Primeworks.DesktopSqlCe.License("Valtatia PTY LTD", "YOUR-LICENSE-KEY")
        Dim objSQLDatabase As SqlCeDatabase = Nothing
        Dim objbatchInsert As SqlCeBatchInsert = Nothing
        Dim objSQLConnectionNet As SqlConnection = Nothing
        Dim objSQLCommandNet As SqlCommand = Nothing
        Dim objSQLDataReader As SqlDataReader = Nothing
        Try
            ' create the connection object
            objSQLConnection = New SqlCeConnection(strSQLCEConnectionString)
            objSQLConnection.License = license
            objSQLConnection.Open()

            ' open sql ce database that will be updated
            objSQLDatabase = objSQLConnection.SqlCeDatabase
            objSQLDatabase.Open()

            ' create the insert command object and set the device 
            ' table name to update the data in
            objbatchInsert = New SqlCeBatchInsert(objSQLDatabase)

            objbatchInsert.Open(strDeviceTable)

            objSQLConnectionNet = New SqlConnection(strSQLConnectionString)
            objSQLConnectionNet.Open()
            objSQLCommandNet = New SqlCommand(strSQLQuery, objSQLConnectionNet)
            objSQLDataReader = objSQLCommandNet.ExecuteReader

            objbatchInsert.Execute(objSQLDataReader)

        Catch ex As Primeworks.DesktopSqlCe.SqlCeException
            blnFillResult = False
            MessageBox.Show(ex.Message, "SQLCE Exception")
        Catch ex1 As SqlException
            blnFillResult = False
            MessageBox.Show(ex1.Message, "SQL Exception")
        Catch ex2 As Exception
            blnFillResult = False
            MessageBox.Show(ex2.Message, "Exception")
        Finally
            'Close connections and cleanup everything
            If objbatchInsert IsNot Nothing Then objbatchInsert.Dispose()
            If objSQLDatabase IsNot Nothing Then objSQLDatabase.Close()
            If objSQLConnection IsNot Nothing Then
                objSQLConnection.Close()
                objSQLConnection.Dispose()
            End If

            If objSQLDataReader IsNot Nothing Then objSQLDataReader.Close()
            If objSQLCommandNet IsNot Nothing Then objSQLCommandNet.Dispose()
            If objSQLConnectionNet IsNot Nothing Then
                objSQLConnectionNet.Close()
                objSQLConnectionNet.Dispose()
            End If
        End Try
        Return blnFillResult
    End Function

End Module
