' Stand-in for Microsoft SQL Server: one client connection speaking TDS 7.4 without encryption (PRELOGIN, LOGIN7,
' SQL batches), running each batch in the database's SQLite file and sending back
' the real rows, row counts and errors.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports Mono.Data.Sqlite

Public Class TdsSession
    ' SQL_Latin1_General_CP1_CI_AS, sent as the default collation and with every NVARCHAR column.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, 0, &H34}
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private ReadOnly Out As New MemoryStream
    Private ReadOnly W As New BinaryWriter(Out, Encoding.Unicode)
    Private PacketSize As Integer = 4096
    Private Db As SqliteConnection

    Public Sub New(ByVal tcp As TcpClient)
        Client = tcp
        Net = tcp.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg As Byte() = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Dim keepOpen As Boolean = True
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : keepOpen = Login(msg)
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text
                        Dim skip As Integer = BitConverter.ToInt32(msg, 0)
                        Execute(Encoding.Unicode.GetString(msg, skip, msg.Length - skip))
                End Select
                Flush()
                If Not keepOpen Then Exit Do
            Loop
        Catch ex As Exception
            If Not TypeOf ex Is IOException Then Console.Error.WriteLine(ex.ToString())
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

    ' Reads the packets of one message, up to the one marked end of message.
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim msg As New MemoryStream
        Do
            Dim header As Byte() = ReadExact(8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body As Byte() = ReadExact(header(2) * 256 + header(3) - 8)
            If body Is Nothing Then Return Nothing
            msg.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return msg.ToArray()
        Loop
    End Function

    Private Function ReadExact(ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = Net.Read(buffer, got, count - got)
            If n = 0 Then Return Nothing
            got += n
        End While
        Return buffer
    End Function

    ' Sends what was written as one tabular-result message, in packets of the agreed size.
    Private Sub Flush()
        Dim data As Byte() = Out.ToArray()
        Out.SetLength(0)
        Dim pos As Integer = 0, id As Integer = 1
        While pos < data.Length
            Dim n As Integer = Math.Min(PacketSize - 8, data.Length - pos)
            Dim header As Byte() = {4, CByte(If(pos + n = data.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            Net.Write(header, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id += 1
        End While
    End Sub

    ' Answers VERSION, ENCRYPTION = ENCRYPT_NOT_SUP (no TLS at all), INSTOPT = 0 and MARS = off.
    Private Sub PreLogin()
        Dim options As Integer() = {0, 6, 1, 1, 2, 1, 4, 1}
        Dim offset As Integer = 21
        For i As Integer = 0 To options.Length - 1 Step 2
            W.Write(CByte(options(i))) : BigEndian(offset) : BigEndian(options(i + 1))
            offset += options(i + 1)
        Next
        W.Write(CByte(&HFF))
        W.Write(New Byte() {11, 0, 0, 0, 0, 0, 2, 0, 0})
    End Sub

    Private Sub BigEndian(ByVal value As Integer)
        W.Write(CByte(value >> 8)) : W.Write(CByte(value And 255))
    End Sub

    ' LOGIN7: checks the login, its password and the database, then acknowledges TDS 7.4.
    Private Function Login(ByVal m As Byte()) As Boolean
        Dim user As String = LoginText(m, 40), database As String = LoginText(m, 68), password As String
        Dim secret As Byte() = New Byte(BitConverter.ToUInt16(m, 46) * 2 - 1) {}
        For i As Integer = 0 To secret.Length - 1
            Dim b As Integer = m(BitConverter.ToUInt16(m, 44) + i) Xor &HA5
            secret(i) = CByte(((b And 15) << 4) Or (b >> 4))
        Next
        password = Encoding.Unicode.GetString(secret)
        If database = "" Then database = "master"

        Dim expected As String = Nothing
        If Not Program.Logins.TryGetValue(user, expected) OrElse expected <> password Then
            SqlError(18456, 14, "Login failed for user '" & user & "'.")
            Done(&HFD, 2, 0, 0)
            Return False
        End If
        If database.ToLower() <> "master" AndAlso Not File.Exists(Program.DbFile(database)) Then
            SqlError(4060, 11, "Cannot open database """ & database & """ requested by the login. The login failed.")
            Done(&HFD, 2, 0, 0)
            Return False
        End If
        Db = Program.OpenDatabase(database)

        Dim requestedSize As Integer = BitConverter.ToInt32(m, 8)
        EnvChange(1, database, "master")
        EnvChange(4, requestedSize.ToString(), PacketSize.ToString())
        Dim start As Long = BeginToken(&HE3)
        W.Write(CByte(7)) : W.Write(CByte(5)) : W.Write(Collation) : W.Write(CByte(0))
        EndToken(start)
        start = BeginToken(&HAD)
        W.Write(CByte(1)) : W.Write(New Byte() {&H74, 0, 0, 4}) : BVarChar("SQL Server stand-in") : W.Write(New Byte() {11, 0, 0, 0})
        EndToken(start)
        Done(&HFD, 0, 0, 0)
        PacketSize = requestedSize
        Return True
    End Function

    Private Shared Function LoginText(ByVal m As Byte(), ByVal at As Integer) As String
        Return Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2)
    End Function

    ' Runs a batch in SQLite and writes its result sets, row count and any error.
    Private Sub Execute(ByVal sql As String)
        Dim failed As Boolean = False
        SyncLock Program.DbLock
            Try
                If sql.IndexOf("sys.databases", StringComparison.OrdinalIgnoreCase) >= 0 Then FillDatabaseList()
                Using cmd As New SqliteCommand(Program.Translate(sql), Db)
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        Dim resultSets As Integer = 0
                        Do
                            If r.FieldCount > 0 Then SendRows(r) : resultSets += 1
                        Loop While r.NextResult()
                        ' SQLite counts 0 changes for a SELECT, which SQL Server does not count at all.
                        If r.RecordsAffected > 0 OrElse (r.RecordsAffected = 0 AndAlso resultSets = 0) Then Done(&HFD, &H11, 0, r.RecordsAffected)
                    End Using
                End Using
            Catch ex As Exception
                SqlError(50000, 16, ex.Message.Split(ChrW(10)).Last()) ' SQLite's own text, without its "SQLite error" line
                failed = True
            End Try
        End SyncLock
        Done(&HFD, If(failed, 2, 0), 0, 0)
    End Sub

    ' Master plus every <database>.db of the data folder, numbered as SQL Server does (system databases 1 to 4).
    Private Sub FillDatabaseList()
        Dim names As New List(Of String) From {"master"}
        names.AddRange(Directory.GetFiles(Program.DataFolder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n))
        Using cmd As New SqliteCommand("DELETE FROM sys.databases", Db)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO sys.databases VALUES (@name, @id)"
            For i As Integer = 0 To names.Count - 1
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@name", names(i))
                cmd.Parameters.AddWithValue("@id", If(i = 0, 1, i + 4))
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ' COLMETADATA, ROW tokens and a DONE with the count. A column is INT, BIGINT or FLOAT when all its values
    ' are such numbers, NVARCHAR otherwise.
    Private Sub SendRows(ByVal r As SqliteDataReader)
        Dim rows As New List(Of Object())
        While r.Read()
            Dim row(r.FieldCount - 1) As Object
            r.GetValues(row)
            rows.Add(row)
        End While
        Dim kinds(r.FieldCount - 1) As Integer
        W.Write(CByte(&H81)) : W.Write(CUShort(r.FieldCount))
        For c As Integer = 0 To r.FieldCount - 1
            Dim col As Integer = c
            Dim present As List(Of Object) = rows.Select(Function(x) x(col)).Where(Function(x) Not IsDBNull(x)).ToList()
            kinds(c) = If(present.Count = 0, KindOf(r.GetFieldType(c), Nothing), present.Max(Function(x) KindOf(x.GetType(), x)))
            W.Write(0) : W.Write(CUShort(1)) ' user type, nullable
            Select Case kinds(c)
                Case 0 : W.Write(New Byte() {&H26, 4})
                Case 1 : W.Write(New Byte() {&H26, 8})
                Case 2 : W.Write(New Byte() {&H6D, 8})
                Case Else : W.Write(CByte(&HE7)) : W.Write(CUShort(8000)) : W.Write(Collation)
            End Select
            BVarChar(r.GetName(c))
        Next
        For Each row As Object() In rows
            W.Write(CByte(&HD1))
            For c As Integer = 0 To row.Length - 1
                If IsDBNull(row(c)) Then
                    If kinds(c) = 3 Then W.Write(CUShort(&HFFFF)) Else W.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(c)
                    Case 0 : W.Write(CByte(4)) : W.Write(Convert.ToInt32(row(c)))
                    Case 1 : W.Write(CByte(8)) : W.Write(Convert.ToInt64(row(c)))
                    Case 2 : W.Write(CByte(8)) : W.Write(Convert.ToDouble(row(c)))
                    Case Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(row(c), CultureInfo.InvariantCulture))
                        W.Write(CUShort(text.Length)) : W.Write(text)
                End Select
            Next
        Next
        Done(&HFD, &H11, &HC1, rows.Count) ' more results follow, count valid, SELECT
    End Sub

    ' 0 INT, 1 BIGINT, 2 FLOAT, 3 NVARCHAR.
    Private Shared Function KindOf(ByVal t As Type, ByVal value As Object) As Integer
        Select Case Type.GetTypeCode(t)
            Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32 : Return 0
            Case TypeCode.Int64 : Return If(value Is Nothing OrElse (CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue), 0, 1)
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return 2
            Case Else : Return 3
        End Select
    End Function

    Private Sub Done(ByVal token As Byte, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(command)) : W.Write(count)
    End Sub

    Private Sub SqlError(ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        Dim start As Long = BeginToken(&HAA)
        W.Write(number) : W.Write(CByte(1)) : W.Write(severity)
        W.Write(CUShort(message.Length)) : W.Write(Encoding.Unicode.GetBytes(message))
        BVarChar(Program.ServerName) : BVarChar("") : W.Write(1)
        EndToken(start)
    End Sub

    Private Sub EnvChange(ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        Dim start As Long = BeginToken(&HE3)
        W.Write(type) : BVarChar(newValue) : BVarChar(oldValue)
        EndToken(start)
    End Sub

    Private Sub BVarChar(ByVal text As String)
        W.Write(CByte(text.Length)) : W.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ' A token with a USHORT length: BeginToken leaves room for the length, EndToken fills it in.
    Private Function BeginToken(ByVal token As Byte) As Long
        W.Write(token) : W.Write(CUShort(0))
        Return Out.Position
    End Function

    Private Sub EndToken(ByVal start As Long)
        Dim length As Long = Out.Position - start
        Out.Position = start - 2
        W.Write(CUShort(length))
        Out.Position = Out.Length
    End Sub
End Class
