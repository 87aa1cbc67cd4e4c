' Stand-in for SQL Server Management Objects (SMO): lists the SQL Server instances that the SQL Browser of this
' machine alone (SSRP on UDP 127.0.0.1:1434) reports, instead of asking the whole network.
Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Microsoft.SqlServer.Management.Smo
    Public Class SmoApplication
        ' One row per instance: Name, Server, Instance (empty for a default instance).
        ' No answer within a second gives an empty table.
        Public Shared Function EnumAvailableSqlServers(ByVal localOnly As Boolean) As DataTable
            Dim table As New DataTable("SqlServers")
            table.Columns.Add("Name") : table.Columns.Add("Server") : table.Columns.Add("Instance")
            Try
                Using udp As New UdpClient()
                    Dim browser As New IPEndPoint(IPAddress.Loopback, 1434)
                    udp.Client.ReceiveTimeout = 1000
                    udp.Send(New Byte() {3}, 1, browser) ' CLNT_UCAST_EX
                    Dim answer As Byte() = udp.Receive(browser)
                    For Each instance As String In Encoding.ASCII.GetString(answer, 3, answer.Length - 3).Split({";;"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim fields As String() = instance.Split(";"c)
                        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To fields.Length - 2 Step 2
                            values(fields(i)) = fields(i + 1)
                        Next
                        Dim server As String = values("ServerName")
                        Dim name As String = If(values("InstanceName").ToUpper() = "MSSQLSERVER", "", values("InstanceName"))
                        table.Rows.Add(If(name = "", server, server & "\" & name), server, name)
                    Next
                End Using
            Catch ex As SocketException
            End Try
            Return table
        End Function
    End Class
End Namespace
