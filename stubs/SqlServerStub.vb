' Stand-in for Microsoft SQL Server, so that BeQual can run and be tested where no SQL Server can be had.
' It listens on a loopback port and speaks the part of TDS that System.Data.SqlClient uses: pre-login
' without encryption, login, SQL batches and RPC sp_executesql. The SQL runs on SQLite through
' Microsoft.Data.Sqlite, in a database file created from src/BeQual.sql. The login is accepted without
' checking its user, password or Windows sign-in token.
' Usage: SqlServerStub.exe [database file] [port]   (defaults: BeQual.db, 1433)
Public Class SqlServerStub

    Private ReadOnly Listener As TcpListener
    Private ReadOnly Database As String

    Public Shared Sub Main(args As String())
        Dim server As New SqlServerStub(If(args.Length > 0, args(0), "BeQual.db"), If(args.Length > 1, CInt(args(1)), 1433))
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & server.Port)
        server.Listen()
    End Sub

    ' Creates the database from the schema when the file does not exist yet, and opens the port (0 takes a free one).
    Public Sub New(file As String, port As Integer)
        Database = "Data Source=" & file
        If Not IO.File.Exists(file) Then
            Dim schema = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BeQual.sql"))
            Using conn As New SqliteConnection(Database), cmd = conn.CreateCommand()
                conn.Open()
                ' The one T-SQL form of the schema that SQLite does not take.
                cmd.CommandText = schema.Replace("int identity(1,1) primary key", "integer primary key autoincrement")
                cmd.ExecuteNonQuery()
            End Using
        End If
        Listener = New TcpListener(IPAddress.Loopback, port)
        Listener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ' Serves each client on a thread of its own, until the process ends.
    Public Sub Listen()
        Do
            Dim client = Listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using stream = client.GetStream(), conn As New SqliteConnection(Database)
            conn.Open()
            Try
                Do
                    Dim message As Byte() = Nothing
                    Select Case ReadMessage(stream, message)
                        Case &H12 : Send(stream, PreLoginResponse())
                        Case &H10 : Send(stream, LoginResponse(message))
                        Case &H1
                            Dim start = SkipHeaders(message)
                            Send(stream, Execute(conn, Text(message, start, message.Length - start), New List(Of SqliteParameter), False))
                        Case &H3 : Send(stream, ExecuteRpc(conn, message))
                        Case -1 : Exit Do
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
        client.Close()
    End Sub

    ' Reads the packets of one message up to the one marked end of message; returns the type, or -1 when the client has gone.
    Private Shared Function ReadMessage(stream As Stream, ByRef message As Byte()) As Integer
        Dim body As New MemoryStream
        Dim header As Byte()
        Do
            header = ReadBytes(stream, 8)
            If header Is Nothing Then Return -1
            Dim data = ReadBytes(stream, header(2) * 256 + header(3) - 8)
            If data Is Nothing Then Return -1
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        message = body.ToArray()
        Return header(0)
    End Function

    Private Shared Function ReadBytes(stream As Stream, count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done = 0
        While done < count
            Dim n = stream.Read(data, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return data
    End Function

    ' Sends a reply (type 4) in packets of at most 4096 bytes, the size the client starts with.
    Private Shared Sub Send(stream As Stream, reply As MemoryStream)
        Dim data = reply.ToArray()
        Dim pos = 0, packet = 1, last = False
        Do
            Dim n = Math.Min(4088, data.Length - pos)
            last = pos + n = data.Length
            stream.Write(New Byte() {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(packet And 255), 0}, 0, 8)
            stream.Write(data, pos, n)
            pos += n
            packet += 1
        Loop Until last
    End Sub

    ' Version 11.0, no encryption, no instance, no MARS.
    Private Shared Function PreLoginResponse() As MemoryStream
        Dim reply As New MemoryStream
        reply.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                                11, 0, 0, 0, 0, 0, 2, 0, 0}, 0, 30)
        Return reply
    End Function

    ' Accepts any login: the database named in it, the collation and packet size, LOGINACK for TDS 7.4, DONE.
    Private Shared Function LoginResponse(login As Byte()) As MemoryStream
        Dim reply As New MemoryStream
        Dim database = Text(login, BitConverter.ToUInt16(login, 68), BitConverter.ToUInt16(login, 70) * 2)
        EnvChange(reply, 1, Unicode(database, True), Unicode("master", True))
        EnvChange(reply, 7, New Byte() {5, 9, 4, &HD0, 0, &H34}, New Byte() {0})
        EnvChange(reply, 4, Unicode("4096", True), Unicode("4096", True))
        Dim program = Unicode("Microsoft SQL Server", True)
        reply.WriteByte(&HAD)
        WriteUShort(reply, 9 + program.Length)
        reply.Write(New Byte() {1, &H74, 0, 0, 4}, 0, 5)
        reply.Write(program, 0, program.Length)
        reply.Write(New Byte() {11, 0, 0, 0}, 0, 4)
        Done(reply, &HFD, 0, 0)
        Return reply
    End Function

    Private Shared Sub EnvChange(reply As MemoryStream, type As Byte, newValue As Byte(), oldValue As Byte())
        reply.WriteByte(&HE3)
        WriteUShort(reply, 1 + newValue.Length + oldValue.Length)
        reply.WriteByte(type)
        reply.Write(newValue, 0, newValue.Length)
        reply.Write(oldValue, 0, oldValue.Length)
    End Sub

    ' Skips ALL_HEADERS, whose first four bytes hold its whole length.
    Private Shared Function SkipHeaders(message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    ' sp_executesql: the statement, the parameter declarations (not needed), then the values by name.
    Private Function ExecuteRpc(conn As SqliteConnection, message As Byte()) As MemoryStream
        Dim pos = SkipHeaders(message)
        Dim nameLength = BitConverter.ToUInt16(message, pos)
        pos += If(nameLength = &HFFFF, 4, 2 + nameLength * 2) + 2
        Dim values As New List(Of Object)
        Dim names As New List(Of String)
        While pos < message.Length
            names.Add(Text(message, pos + 1, message(pos) * 2))
            pos += 1 + message(pos) * 2 + 1
            values.Add(ReadValue(message, pos))
        End While
        Dim parameters As New List(Of SqliteParameter)
        For i = 2 To values.Count - 1
            parameters.Add(New SqliteParameter(names(i), If(values(i), DBNull.Value)))
        Next
        Return Execute(conn, CStr(values(0)), parameters, True)
    End Function

    ' Reads one parameter's type and value, for the types that SqlClient sends for String, Integer, Boolean and DateTime.
    Private Shared Function ReadValue(message As Byte(), ByRef pos As Integer) As Object
        Dim type = message(pos)
        Select Case type
            Case &HE7
                Dim maxLength = BitConverter.ToUInt16(message, pos + 1)
                pos += 8
                If maxLength = &HFFFF Then
                    ' nvarchar(max): total length, then chunks each led by its length, ending with an empty one.
                    Dim total = BitConverter.ToUInt64(message, pos)
                    pos += 8
                    If total = ULong.MaxValue Then Return Nothing
                    Dim chunks As New MemoryStream
                    Do
                        Dim n = BitConverter.ToInt32(message, pos)
                        chunks.Write(message, pos + 4, n)
                        pos += 4 + n
                        If n = 0 Then Exit Do
                    Loop
                    Return Encoding.Unicode.GetString(chunks.ToArray())
                End If
                Dim length = BitConverter.ToUInt16(message, pos)
                pos += 2
                If length = &HFFFF Then Return Nothing
                pos += length
                Return Text(message, pos - length, length)
            Case &H26, &H68, &H6F
                Dim length = message(pos + 2)
                pos += 3 + length
                Dim start = pos - length
                Select Case If(length = 0, 0, type)
                    Case 0 : Return Nothing
                    Case &H68 : Return message(start) <> 0
                    Case &H6F : Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(message, start)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(message, start + 4) / 0.3))
                    Case Else : Return BitConverter.ToInt32(message, start)
                End Select
        End Select
        Throw New NotSupportedException("parameter type " & type)
    End Function

    ' Runs the SQL and answers with its rows, or with the rows-affected count, or with the error.
    ' A batch ends with DONE; an RPC with DONEINPROC and DONEPROC.
    Private Function Execute(conn As SqliteConnection, sql As String, parameters As List(Of SqliteParameter), rpc As Boolean) As MemoryStream
        Dim reply As New MemoryStream
        Try
            Using cmd = conn.CreateCommand()
                ' @@IDENTITY, the last identity this connection inserted, is SQLite's last_insert_rowid().
                cmd.CommandText = sql.Replace("@@IDENTITY", "last_insert_rowid()")
                cmd.Parameters.AddRange(parameters)
                Using reader = cmd.ExecuteReader()
                    Dim count = 0
                    If reader.FieldCount > 0 Then
                        Dim types = ColumnMetadata(reply, reader)
                        While reader.Read()
                            Row(reply, reader, types)
                            count += 1
                        End While
                    Else
                        count = reader.RecordsAffected
                    End If
                    If rpc Then
                        Done(reply, &HFF, &H11, count)
                        Done(reply, &HFE, 0, 0)
                    Else
                        Done(reply, &HFD, &H10, count)
                    End If
                End Using
            End Using
        Catch ex As Exception
            reply.SetLength(0)
            Dim messageText = Unicode(ex.Message, False)
            Dim server = Unicode("127.0.0.1", True)
            reply.WriteByte(&HAA)
            WriteUShort(reply, 4 + 1 + 1 + 2 + messageText.Length + server.Length + 1 + 4)
            reply.Write(BitConverter.GetBytes(50000), 0, 4)
            reply.Write(New Byte() {1, 16}, 0, 2)
            WriteUShort(reply, ex.Message.Length)
            reply.Write(messageText, 0, messageText.Length)
            reply.Write(server, 0, server.Length)
            reply.Write(New Byte() {0, 1, 0, 0, 0}, 0, 5)
            Done(reply, If(rpc, &HFE, &HFD), 2, 0)
        End Try
        Return reply
    End Function

    ' Column types follow the declared SQL types: int, bit and datetime as such, anything else as nvarchar.
    Private Shared Function ColumnMetadata(reply As MemoryStream, reader As SqliteDataReader) As String()
        Dim types(reader.FieldCount - 1) As String
        reply.WriteByte(&H81)
        WriteUShort(reply, reader.FieldCount)
        For i = 0 To reader.FieldCount - 1
            types(i) = reader.GetDataTypeName(i).ToLowerInvariant()
            reply.Write(New Byte() {0, 0, 0, 0, 1, 0}, 0, 6)
            Select Case types(i)
                Case "int", "integer" : reply.Write(New Byte() {&H26, 4}, 0, 2)
                Case "bit" : reply.Write(New Byte() {&H68, 1}, 0, 2)
                Case "datetime" : reply.Write(New Byte() {&H6F, 8}, 0, 2)
                Case Else : reply.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34}, 0, 8)
            End Select
            Dim name = Unicode(reader.GetName(i), True)
            reply.Write(name, 0, name.Length)
        Next
        Return types
    End Function

    Private Shared Sub Row(reply As MemoryStream, reader As SqliteDataReader, types As String())
        reply.WriteByte(&HD1)
        For i = 0 To types.Length - 1
            Dim isNull = reader.IsDBNull(i)
            Select Case types(i)
                Case "int", "integer"
                    reply.WriteByte(CByte(If(isNull, 0, 4)))
                    If Not isNull Then reply.Write(BitConverter.GetBytes(reader.GetInt32(i)), 0, 4)
                Case "bit"
                    reply.WriteByte(CByte(If(isNull, 0, 1)))
                    If Not isNull Then reply.WriteByte(CByte(If(reader.GetBoolean(i), 1, 0)))
                Case "datetime"
                    reply.WriteByte(CByte(If(isNull, 0, 8)))
                    If Not isNull Then
                        Dim value = reader.GetDateTime(i)
                        reply.Write(BitConverter.GetBytes((value.Date - New DateTime(1900, 1, 1)).Days), 0, 4)
                        reply.Write(BitConverter.GetBytes(CUInt(Math.Round(value.TimeOfDay.TotalMilliseconds * 0.3))), 0, 4)
                    End If
                Case Else
                    If isNull Then
                        WriteUShort(reply, &HFFFF)
                    Else
                        Dim value = Encoding.Unicode.GetBytes(reader.GetString(i))
                        WriteUShort(reply, value.Length)
                        reply.Write(value, 0, value.Length)
                    End If
            End Select
        Next
    End Sub

    Private Shared Sub Done(reply As MemoryStream, token As Byte, status As Integer, count As Long)
        reply.WriteByte(token)
        WriteUShort(reply, status)
        WriteUShort(reply, 0)
        reply.Write(BitConverter.GetBytes(count), 0, 8)
    End Sub

    Private Shared Sub WriteUShort(reply As MemoryStream, value As Integer)
        reply.Write(BitConverter.GetBytes(CUShort(value)), 0, 2)
    End Sub

    ' UTF-16 text, led by its length in characters as one byte when asked (B_VARCHAR).
    Private Shared Function Unicode(value As String, withLength As Boolean) As Byte()
        Dim data = Encoding.Unicode.GetBytes(value)
        If Not withLength Then Return data
        Dim result(data.Length) As Byte
        result(0) = CByte(value.Length)
        data.CopyTo(result, 1)
        Return result
    End Function

    Private Shared Function Text(data As Byte(), start As Integer, length As Integer) As String
        Return Encoding.Unicode.GetString(data, start, length)
    End Function

End Class
