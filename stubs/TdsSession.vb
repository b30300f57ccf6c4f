' Stand-in for SQL Server (stubs/): one client connection speaking TDS 7.2 as far as SqlClient
' needs it (PRELOGIN, LOGIN7 with SQL Server or Windows sign-in, SQL batches, RPC sp_executesql).
' Each query goes to PostgreSQL with lexical changes only; its rows come back as TDS tokens.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Public Class TdsSession
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly inst As InstanceSettings
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096
    Private database As String = "master"

    Public Sub New(client As TcpClient, inst As InstanceSettings)
        Me.client = client
        Me.stream = client.GetStream()
        Me.inst = inst
    End Sub

    Public Sub Run()
        Try
            Dim type As Byte
            Do
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Send(PreloginReply())
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : Send(Execute(Encoding.Unicode.GetString(msg, HeadersLength(msg), msg.Length - HeadersLength(msg)), Nothing, False))
                    Case &H3 : Send(Rpc(msg))
                    ' An attention is read only after the batch before it has been answered, so
                    ' nothing is cancelled and only a DONE with the attention flag (0x20) goes
                    ' back; SQL Server stops the request that is running.
                    Case &H6 : Send(Done(&HFD, &H20, 0))
                End Select
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        Finally
            pg?.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    Private Function ReadExact(n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim r = stream.Read(buf, got, n - got)
            If r = 0 Then Return Nothing
            got += r
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim hdr = ReadExact(8)
            If hdr Is Nothing Then Return Nothing
            type = hdr(0)
            Dim body = ReadExact(hdr(2) * 256 + hdr(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (hdr(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    ' Replies are tabular results (type 4), split into packets of the agreed size.
    Private Sub Send(data As Byte())
        Dim off = 0, id = 1, last = False
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - off)
            last = off + n >= data.Length
            Dim len = n + 8
            stream.Write({4, If(last, 1, 0), CByte(len >> 8), CByte(len And 255), 0, 0, CByte(id And 255), 0}, 0, 8)
            stream.Write(data, off, n)
            off += n
            id += 1
        Loop Until last
        stream.Flush()
    End Sub

    ' Every TDS 7.2 request starts with ALL_HEADERS, whose first DWORD is its own length.
    Private Shared Function HeadersLength(msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function

    ' ---- PRELOGIN and LOGIN7 ----

    Private Function PreloginReply() As Byte()
        Dim v = VersionParts()
        Dim w As New Writer
        ' option, offset, length: VERSION, ENCRYPTION, INSTOPT, THREADID, MARS, terminator
        Dim opts = {New Integer() {0, 26, 6}, New Integer() {1, 32, 1}, New Integer() {2, 33, 1}, New Integer() {3, 34, 4}, New Integer() {4, 38, 1}}
        For Each o In opts
            w.B(o(0)) : w.B(o(1) >> 8) : w.B(o(1) And 255) : w.B(0) : w.B(o(2))
        Next
        w.B(&HFF)
        w.B(v(0)) : w.B(v(1)) : w.B(v(2) >> 8) : w.B(v(2) And 255) : w.U16(0)
        ' The PRELOGIN reply offers no encryption (ENCRYPT_NOT_SUP), so the LOGIN7 with its
        ' scrambled password crosses the socket in the clear; SQL Server 2005 and later encrypt at
        ' least the login packet.
        w.B(2) ' ENCRYPT_NOT_SUP
        w.B(0)
        w.I32(Environment.CurrentManagedThreadId)
        w.B(0)
        Return w.ToArray()
    End Function

    Private Function VersionParts() As Integer()
        Dim p = inst.Version.Split("."c)
        Return {CInt(p(0)), CInt(p(1)), CInt(p(2))}
    End Function

    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(msg, at), cch = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, off, cch * 2)
    End Function

    Private Function Login(msg As Byte()) As Boolean
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
        Dim db = LoginString(msg, 68)
        If db <> "" Then database = db
        Dim w As New Writer
        Try
            If (msg(25) And &H80) <> 0 Then
                Dim off = BitConverter.ToUInt16(msg, 78), len = BitConverter.ToUInt16(msg, 80)
                Dim token(len - 1) As Byte
                Array.Copy(msg, off, token, 0, len)
                Dim role = WindowsSignIn(token)
                If role Is Nothing Then Return False
                pg = Open(Program.Settings.PostgresAdmin, Nothing, Nothing)
                Using cmd As New NpgsqlCommand("SELECT set_config('session_authorization', @role, false)", pg)
                    cmd.Parameters.AddWithValue("role", role)
                    cmd.ExecuteNonQuery()
                End Using
            Else
                Dim pass = Encoding.Unicode.GetString(Unscramble(msg, BitConverter.ToUInt16(msg, 44), BitConverter.ToUInt16(msg, 46) * 2))
                pg = Open(Program.Settings.Postgres, LoginString(msg, 40), pass)
            End If
        Catch ex As Exception
            ' The failure text is the PostgreSQL exception's message (such as password
            ' authentication failed) under SQL Server's number 18456, where SQL Server itself
            ' sends its own Login failed message.
            w.ErrorToken(18456, 14, ex.Message, inst.Name)
            w.Bytes(Done(&HFD, 2, 0))
            Send(w.ToArray())
            Return False
        End Try
        w.EnvChange(1, database, "master")
        w.B(&HE3) : w.U16(8) : w.B(7) : w.B(5) : w.Bytes({9, 4, &HD0, 0, &H34}) : w.B(0)
        w.EnvChange(4, packetSize.ToString(), "4096")
        Dim v = VersionParts()
        Dim name = "Microsoft SQL Server"
        w.B(&HAD) : w.U16(1 + 4 + 1 + name.Length * 2 + 4)
        ' The LOGINACK always claims TDS 7.2 (0x72090002) whatever the instance's version, whereas
        ' SQL Server 2000 (version 8) acknowledges TDS 7.1.
        w.B(1) : w.Bytes({&H72, 9, 0, 2}) : w.BVarchar(name)
        w.B(v(0)) : w.B(v(1)) : w.B(v(2) >> 8) : w.B(v(2) And 255)
        w.Bytes(Done(&HFD, 0, 0))
        Send(w.ToArray())
        Return True
    End Function

    ' LOGIN7 passwords: each byte XOR 0xA5, then its nibbles swapped.
    Private Shared Function Unscramble(msg As Byte(), off As Integer, len As Integer) As Byte()
        Dim b(len - 1) As Byte
        For i = 0 To len - 1
            Dim x = msg(off + i) Xor &HA5
            b(i) = CByte(((x << 4) And &HF0) Or (x >> 4))
        Next
        Return b
    End Function

    ' Accepts the client's SSPI token with the service keytab; the user is the Kerberos
    ' principal's name, which is also the PostgreSQL role.
    Private Function WindowsSignIn(token As Byte()) As String
        Using auth As New NegotiateAuthentication(New NegotiateAuthenticationServerOptions())
            Do
                Dim status As NegotiateAuthenticationStatusCode
                Dim reply = auth.GetOutgoingBlob(token, status)
                If status <> NegotiateAuthenticationStatusCode.Completed AndAlso status <> NegotiateAuthenticationStatusCode.ContinueNeeded Then
                    Dim w As New Writer
                    w.ErrorToken(18452, 14, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication. (" & status.ToString() & ")", inst.Name)
                    w.Bytes(Done(&HFD, 2, 0))
                    Send(w.ToArray())
                    Return Nothing
                End If
                ' The last token (Kerberos' reply) is not sent: SqlClient under Mono fails on it,
                ' and its sign-in is complete without it.
                If status = NegotiateAuthenticationStatusCode.ContinueNeeded Then
                    Dim w As New Writer
                    w.B(&HED) : w.U16(reply.Length) : w.Bytes(reply)
                    Send(w.ToArray())
                    Dim type As Byte
                    token = ReadMessage(type) ' the client answers an SSPI token with an SSPI message
                    If token Is Nothing Then Return Nothing
                End If
                If status = NegotiateAuthenticationStatusCode.Completed Then
                    Return auth.RemoteIdentity.Name.Split("@"c)(0)
                End If
            Loop
        End Using
    End Function

    Private Function Open(connection As String, user As String, pass As String) As NpgsqlConnection
        Dim csb As New NpgsqlConnectionStringBuilder(connection) With {.Database = database, .SearchPath = "public,dbo"}
        If user IsNot Nothing Then
            csb.Username = user
            csb.Password = pass
        End If
        Dim c As New NpgsqlConnection(csb.ConnectionString)
        c.Open()
        Return c
    End Function

    ' ---- requests ----

    ' RPC: sp_executesql (procedure id 10 or by name) with the statement, the declarations and
    ' the NVARCHAR parameters.
    Private Function Rpc(msg As Byte()) As Byte()
        Dim r As New Reader(msg, HeadersLength(msg))
        Dim nameLen = r.U16()
        ' The procedure id or name is skipped unchecked, so every RPC is run as if it were
        ' sp_executesql.
        If nameLen = &HFFFF Then r.U16() Else r.Skip(nameLen * 2)
        r.U16()
        Dim sql As String = Nothing
        Dim args As New List(Of KeyValuePair(Of String, Object))
        Dim n = 0
        While r.More
            Dim pname = r.BVarchar()
            r.B()
            Dim value = r.Value()
            ' Only the first parameter (the statement) and those after the second are used: the
            ' declarations are skipped and each value is bound as text, where SQL Server types
            ' every parameter by those declarations.
            If n = 0 Then
                sql = CStr(value)
            ElseIf n > 1 Then
                args.Add(New KeyValuePair(Of String, Object)(pname.TrimStart("@"c), value))
            End If
            n += 1
        End While
        Return Execute(sql, args, True)
    End Function

    Private Function Execute(sql As String, args As List(Of KeyValuePair(Of String, Object)), rpc As Boolean) As Byte()
        Dim w As New Writer
        Dim doneToken As Byte = If(rpc, &HFF, &HFD)
        Try
            Using cmd As New NpgsqlCommand(Translate(sql), pg)
                If args IsNot Nothing Then
                    For Each a In args
                        cmd.Parameters.AddWithValue(a.Key, If(a.Value, DBNull.Value))
                    Next
                End If
                Using rd = cmd.ExecuteReader()
                    Do
                        Dim count = 0L
                        If rd.FieldCount > 0 Then
                            w.ColMetadata(rd)
                            While rd.Read()
                                w.Row(rd)
                                count += 1
                            End While
                        Else
                            count = Math.Max(0, rd.RecordsAffected)
                        End If
                        Dim more = rd.NextResult()
                        w.Bytes(Done(doneToken, If(more, &H11, &H10), count))
                        If Not more Then Exit Do
                    Loop
                End Using
            End Using
        Catch ex As Exception
            w = New Writer
            ' Every failed query is reported as error 50000, severity 16, with PostgreSQL's
            ' message, where SQL Server sends its own number for each error.
            w.ErrorToken(50000, 16, ex.Message, inst.Name)
            w.Bytes(Done(doneToken, 2, 0))
        End Try
        If rpc Then
            ' The RETURNSTATUS is always 0.
            w.B(&H79) : w.I32(0)
            w.Bytes(Done(&HFE, 0, 0))
        End If
        Return w.ToArray()
    End Function

    ' T-SQL to PostgreSQL, outside string literals only: [name] becomes "name". @parameters stay
    ' as they are, since Npgsql binds @name.
    Public Shared Function Translate(sql As String) As String
        Dim sb As New StringBuilder
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            If c = "'"c Then
                Dim j = i + 1
                While j < sql.Length
                    If sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 1 Else Exit While
                    End If
                    j += 1
                End While
                sb.Append(sql, i, Math.Min(j + 1, sql.Length) - i)
                i = j + 1
            ElseIf c = "["c Then
                Dim name As New StringBuilder
                Dim j = i + 1
                While j < sql.Length
                    If sql(j) = "]"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "]"c Then j += 1 Else Exit While
                    End If
                    name.Append(sql(j))
                    j += 1
                End While
                sb.Append(""""c).Append(name.Replace("""", """""")).Append(""""c)
                i = j + 1
            Else
                sb.Append(c)
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Private Shared Function Done(token As Byte, status As Integer, count As Long) As Byte()
        Dim w As New Writer
        w.B(token) : w.U16(status) : w.U16(&HC1) : w.I64(count)
        Return w.ToArray()
    End Function
End Class
