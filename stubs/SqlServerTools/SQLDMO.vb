' Stand-in for SQL-DMO: logs in to a server through System.Data.SqlClient as the OS account (the stand-in for
' Windows authentication: that login has no password) and lists the server's databases from sys.databases.
Imports System.Data.SqlClient

Namespace SQLDMO
    Public Class SQLServer
        Public Property LoginTimeout As Integer = 15
        Public Property LoginSecure As Boolean
        Public ReadOnly Property Databases As New List(Of Database)

        Public Sub Connect(ByVal serverName As String)
            If Not LoginSecure Then Throw New NotSupportedException("Only LoginSecure connections are stood in for.")
            Dim builder As New SqlConnectionStringBuilder With {.DataSource = serverName, .InitialCatalog = "master",
                .UserID = Environment.UserName, .Password = "", .ConnectTimeout = LoginTimeout}
            Using cn As New SqlConnection(builder.ConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("SELECT name, database_id FROM sys.databases ORDER BY database_id", cn)
                    Using r As SqlDataReader = cmd.ExecuteReader()
                        Databases.Clear()
                        While r.Read()
                            ' Database ids 1 to 4 are SQL Server's system databases (master, tempdb, model, msdb).
                            Databases.Add(New Database With {.Name = r.GetString(0), .SystemObject = Convert.ToInt32(r(1)) <= 4})
                        End While
                    End Using
                End Using
            End Using
        End Sub

        ' Connect reads the list over a connection of its own and closes it, so nothing is left open.
        Public Sub DisConnect()
        End Sub
    End Class

    Public Class Database
        Public Property Name As String
        Public Property SystemObject As Boolean
    End Class
End Namespace
