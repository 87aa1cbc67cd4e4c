' Stand-in for Primeworks.DesktopSqlCe's command, data adapter and batch insert classes: statements run on
' the connection's SQLite file instead of the handheld's SQL CE database; SQLite errors come out as SqlCeException.
Imports Mono.Data.Sqlite

Public Class SqlCeCommand
    Public Property CommandText As String
    Public Property Connection As SqlCeConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal sql As String, ByVal conn As SqlCeConnection)
        CommandText = sql
        Connection = conn
    End Sub

    Public Function ExecuteNonQuery() As Integer
        Return Run(Function(cmd) cmd.ExecuteNonQuery())
    End Function

    Public Function ExecuteScalar() As Object
        Return Run(Function(cmd) cmd.ExecuteScalar())
    End Function

    ' Each statement's SQLite command is disposed once it has run, so nothing is left to release.
    Public Sub Dispose()
    End Sub

    Friend Function Run(Of T)(ByVal work As Func(Of SqliteCommand, T)) As T
        Using cmd As New SqliteCommand(CommandText, Connection.Sqlite())
            Try
                Return work(cmd)
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message)
            End Try
        End Using
    End Function
End Class

Public Class SqlCeDataAdapter
    Private ReadOnly objCommand As SqlCeCommand

    Public Sub New(ByVal sql As String, ByVal conn As SqlCeConnection)
        objCommand = New SqlCeCommand(sql, conn)
    End Sub

    Public Function Fill(ByVal dataSet As DataSet, ByVal tableName As String) As Integer
        Return objCommand.Run(Function(cmd) New SqliteDataAdapter(cmd).Fill(dataSet, tableName))
    End Function
End Class

' Inserts every row of a reader into one device table, matching the reader's columns to the
' table's by name and leaving out those the table does not have, in one transaction.
Public Class SqlCeBatchInsert
    Private ReadOnly objDatabase As SqlCeDatabase
    Private strTable As String
    Private ReadOnly hsColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal database As SqlCeDatabase)
        objDatabase = database
    End Sub

    Public Sub Open(ByVal tableName As String)
        Dim dsColumns As New DataSet()
        Call New SqlCeDataAdapter("PRAGMA table_info(""" & tableName & """)", objDatabase.Connection).Fill(dsColumns, "Columns")
        hsColumns.Clear()
        For Each row As DataRow In dsColumns.Tables("Columns").Rows
            hsColumns.Add(CStr(row("name")))
        Next
        If hsColumns.Count = 0 Then Throw New SqlCeException("The table " & tableName & " is not in the device database.")
        strTable = tableName
    End Sub

    Public Sub Execute(ByVal reader As IDataReader)
        Dim lstFields As New List(Of Integer)
        Dim lstNames As New List(Of String)
        For i As Integer = 0 To reader.FieldCount - 1
            If hsColumns.Contains(reader.GetName(i)) Then lstFields.Add(i) : lstNames.Add("""" & reader.GetName(i) & """")
        Next
        Dim strSql As String = "INSERT INTO """ & strTable & """ (" & String.Join(",", lstNames) & ") VALUES (" &
            String.Join(",", lstFields.ConvertAll(Function(i) "@p" & i)) & ")"
        Call New SqlCeCommand(strSql, objDatabase.Connection).Run(
            Function(cmd)
                Using trn As SqliteTransaction = cmd.Connection.BeginTransaction()
                    cmd.Transaction = trn
                    While reader.Read()
                        cmd.Parameters.Clear()
                        For Each i As Integer In lstFields
                            cmd.Parameters.AddWithValue("@p" & i, reader.GetValue(i))
                        Next
                        cmd.ExecuteNonQuery()
                    End While
                    trn.Commit()
                End Using
                Return 0
            End Function)
    End Sub

    Public Sub Dispose()
    End Sub
End Class
