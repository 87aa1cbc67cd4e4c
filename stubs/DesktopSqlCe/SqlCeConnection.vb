' Stand-in for Primeworks.DesktopSqlCe's connection classes: instead of reaching the handheld's SQL CE
' database over ActiveSync, a connection opens the SQLite file that the device path names under the
' folder in the environment variable OPM_DEVICE (the device is there while that folder exists).
Imports System.IO
Imports Mono.Data.Sqlite

Public Class License
    ' The licence is only carried by the connection; the stand-in does not read it.
    Public Sub New(ByVal name As String, ByVal key As String)
    End Sub
End Class

Public Class SqlCeException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class SqlCeConnection
    Private ReadOnly strDevicePath As String
    Private objSqlite As SqliteConnection

    Public Property License As License
    Public ReadOnly Property SqlCeDatabase As SqlCeDatabase

    ' The connection string is like "Data Source=\My Documents\OrderPicking.sdf".
    Public Sub New(ByVal connectionString As String)
        strDevicePath = connectionString.Substring(connectionString.IndexOf("="c) + 1).Trim()
        SqlCeDatabase = New SqlCeDatabase(Me)
    End Sub

    Public Sub Open()
        Dim strFolder As String = Environment.GetEnvironmentVariable("OPM_DEVICE")
        If String.IsNullOrEmpty(strFolder) OrElse Not Directory.Exists(strFolder) Then Throw New SqlCeException("No device is connected.")
        Dim strFile As String = Path.Combine(strFolder, strDevicePath.TrimStart("\"c).Replace("\"c, Path.DirectorySeparatorChar))
        If Not File.Exists(strFile) Then Throw New SqlCeException("The database " & strDevicePath & " is not on the device.")
        objSqlite = New SqliteConnection("Data Source=" & strFile)
        objSqlite.Open()
    End Sub

    Public Sub Close()
        If objSqlite IsNot Nothing Then objSqlite.Close()
    End Sub

    Public Sub Dispose()
        If objSqlite IsNot Nothing Then objSqlite.Dispose()
    End Sub

    Friend Function Sqlite() As SqliteConnection
        If objSqlite Is Nothing OrElse objSqlite.State <> ConnectionState.Open Then Throw New SqlCeException("The connection is not open.")
        Return objSqlite
    End Function
End Class

Public Class SqlCeDatabase
    Friend ReadOnly Connection As SqlCeConnection

    Friend Sub New(ByVal conn As SqlCeConnection)
        Connection = conn
    End Sub

    ' SQLite reads the schema as each statement runs, and the database is the connection's open
    ' file, so these have nothing to do.
    Public Sub LoadSchema()
    End Sub

    Public Sub Open()
    End Sub

    Public Sub Close()
    End Sub
End Class
