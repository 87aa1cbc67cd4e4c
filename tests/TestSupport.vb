Imports Mono.Data.Sqlite
Imports OrderPickingManager

''' <summary>
''' What the tests share: a fresh device (the OPM_DEVICE folder, made from the device schema in
''' stubs), a fresh copy of the sample company file, empty order tables on the SQL Server stand-in
''' that tests/run.sh starts, and reads of the device database and the company file.
''' </summary>
Public Module TestSupport

    Public ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    Public ReadOnly Property DeviceFile As String
        Get
            Return Path.Combine(Environment.GetEnvironmentVariable("OPM_DEVICE"), "My Documents", "OrderPicking.sdf")
        End Get
    End Property

    ''' <summary>
    ''' Empties the server's order tables, connects a new device and copies the sample company file.
    ''' </summary>
    Public Sub ResetAll()
        clsDatabaseFunctions.DeleteSalesOrderDetail()
        clsDatabaseFunctions.DeleteSalesOrder()
        clsDatabaseFunctions.ExecuteNonQuery(mdlStartUp.gConnectionString, CommandType.Text, "DELETE FROM SalesOrderDetailTransaction")
        clsDatabaseFunctions.ExecuteNonQuery(mdlStartUp.gConnectionString, CommandType.Text, "DELETE FROM SalesOrderStatus")

        Dim device As String = Environment.GetEnvironmentVariable("OPM_DEVICE")
        If Directory.Exists(device) Then Directory.Delete(device, True)
        Directory.CreateDirectory(Path.GetDirectoryName(DeviceFile))
        DeviceExecute(File.ReadAllText(Path.Combine(RepoRoot, "stubs", "DesktopSqlCe", "device.sql")))

        mdlStartUp.gStrQBFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Company.qbw")
        File.Copy(Path.Combine(RepoRoot, "stubs", "QuickBooks", "Sample.qbw"), mdlStartUp.gStrQBFile, True)
    End Sub

    ''' <summary>
    ''' Runs SQL on the device database, as the handheld's own program does when it picks.
    ''' </summary>
    Public Sub DeviceExecute(ByVal sql As String, ParamArray values() As Object)
        Using conn As New SqliteConnection("Data Source=" & DeviceFile)
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function DeviceTable(ByVal sql As String) As DataTable
        Dim table As New DataTable
        Using adapter As New SqliteDataAdapter(sql, "Data Source=" & DeviceFile)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Public Function ServerTable(ByVal sql As String) As DataTable
        Return clsDatabaseFunctions.ReturnDataset(mdlStartUp.gConnectionString, sql).Tables(0)
    End Function

    Public Function CompanyFile() As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument
        doc.Load(mdlStartUp.gStrQBFile)
        Return doc
    End Function

    ''' <summary>
    ''' Starts a WinForms timer that hands each open form to answer, as a user answers a dialog or
    ''' closes a window while the program waits in ShowDialog or Application.Run.
    ''' </summary>
    Public Function AnswerForms(ByVal answer As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form).ToArray, answer)
        timer.Start()
        Return timer
    End Function

    Public Function TodaysLog() As String
        Dim filename As String = clsUtility.GetLogFileName()
        Return If(File.Exists(filename), File.ReadAllText(filename), "")
    End Function

End Module
