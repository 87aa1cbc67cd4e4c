' Stand-in for Microsoft SQL Server: one client connection speaking TDS 7.4 without encryption (PRELOGIN, LOGIN7,
' SQL batches, sp_executesql RPCs, attention), running each batch in the database's SQLite file and sending back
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
                        Execute(Encoding.Unicode.GetString(msg, skip, msg.Length - skip), New List(Of String), New List(Of Object), False)
                    Case &H3 : Rpc(msg)
                    Case &H6 : Done(&HFD, &H20, 0, 0) ' attention acknowledged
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

    ' RPC: only sp_executesql (by id 10 or by name), with INT/BIT/FLOAT and NVARCHAR parameters.
    Private Sub Rpc(ByVal m As Byte())
        Dim p As Integer = BitConverter.ToInt32(m, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(m, p)
        Dim proc As String
        If nameLength = &HFFFF Then
            proc = If(BitConverter.ToUInt16(m, p + 2) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(m, p + 2))
            p += 4
        Else
            proc = Encoding.Unicode.GetString(m, p + 2, nameLength * 2)
            p += 2 + nameLength * 2
        End If
        p += 2 ' option flags
        Dim names As New List(Of String), values As New List(Of Object)
        While p < m.Length
            names.Add(Encoding.Unicode.GetString(m, p + 1, m(p) * 2))
            p += 1 + m(p) * 2 + 1 ' name, status flags
            Dim type As Byte = m(p)
            Select Case type
                Case &H26, &H68, &H6D ' INTN, BITN, FLTN: max length, length, value
                    Dim n As Integer = m(p + 2)
                    p += 3
                    If n = 0 Then
                        values.Add(DBNull.Value)
                    ElseIf type = &H6D Then
                        values.Add(If(n = 4, BitConverter.ToSingle(m, p), BitConverter.ToDouble(m, p)))
                    Else
                        values.Add(If(n = 1, CLng(m(p)), If(n = 2, BitConverter.ToInt16(m, p), If(n = 4, BitConverter.ToInt32(m, p), BitConverter.ToInt64(m, p)))))
                    End If
                    p += n
                Case &HE7 ' NVARCHAR: max length, collation, then the value (PLP chunks for nvarchar(max))
                    Dim max As Integer = BitConverter.ToUInt16(m, p + 1)
                    p += 8
                    If max <> &HFFFF Then
                        Dim n As Integer = BitConverter.ToUInt16(m, p)
                        p += 2
                        values.Add(If(n = &HFFFF, CObj(DBNull.Value), Encoding.Unicode.GetString(m, p, n)))
                        If n <> &HFFFF Then p += n
                    ElseIf BitConverter.ToUInt64(m, p) = UInt64.MaxValue Then
                        values.Add(DBNull.Value) : p += 8
                    Else
                        Dim text As New MemoryStream
                        p += 8
                        Do
                            Dim chunk As Integer = BitConverter.ToInt32(m, p)
                            p += 4
                            If chunk = 0 Then Exit Do
                            text.Write(m, p, chunk) : p += chunk
                        Loop
                        values.Add(Encoding.Unicode.GetString(text.ToArray()))
                    End If
                Case Else
                    SqlError(8016, 16, "The stand-in does not take parameters of TDS type 0x" & type.ToString("X2") & ".")
                    Done(&HFE, 2, 0, 0)
                    Return
            End Select
        End While
        If proc.ToLower() <> "sp_executesql" OrElse values.Count = 0 Then
            SqlError(2812, 16, "Could not find stored procedure '" & proc & "'.")
            Done(&HFE, 2, 0, 0)
            Return
        End If
        ' @stmt and @params come first; the named values follow.
        Execute(CStr(values(0)), names.Skip(2).ToList(), values.Skip(2).ToList(), True)
    End Sub

    ' Runs a batch in SQLite and writes its result sets, row count and any error.
    Private Sub Execute(ByVal sql As String, ByVal names As List(Of String), ByVal values As List(Of Object), ByVal inProc As Boolean)
        Dim doneToken As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
        Dim failed As Boolean = False
        SyncLock Program.DbLock
            Try
                If sql.IndexOf("sys.databases", StringComparison.OrdinalIgnoreCase) >= 0 Then FillDatabaseList()
                Using cmd As New SqliteCommand(Program.Translate(sql), Db)
                    For i As Integer = 0 To names.Count - 1
                        cmd.Parameters.AddWithValue(names(i), values(i))
                    Next
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        Dim resultSets As Integer = 0
                        Do
                            If r.FieldCount > 0 Then SendRows(r, doneToken) : resultSets += 1
                        Loop While r.NextResult()
                        ' SQLite counts 0 changes for a SELECT, which SQL Server does not count at all.
                        If r.RecordsAffected > 0 OrElse (r.RecordsAffected = 0 AndAlso resultSets = 0) Then Done(doneToken, &H11, 0, r.RecordsAffected)
                    End Using
                End Using
            Catch ex As Exception
                SqlError(50000, 16, ex.Message.Split(ChrW(10)).Last()) ' SQLite's own text, without its "SQLite error" line
                failed = True
            End Try
        End SyncLock
        If inProc Then
            W.Write(CByte(&H79)) : W.Write(0) ' RETURNSTATUS
            Done(&HFE, If(failed, 2, 0), 0, 0)
        Else
            Done(&HFD, If(failed, 2, 0), 0, 0)
        End If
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
    Private Sub SendRows(ByVal r As SqliteDataReader, ByVal doneToken As Byte)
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
        Done(doneToken, &H11, &HC1, rows.Count) ' more results follow, count valid, SELECT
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
