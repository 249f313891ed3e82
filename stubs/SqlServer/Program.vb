''' <summary>
''' A stand-in for SQL Server, which cannot be had here: it listens on 127.0.0.1:1433 and speaks
''' just enough of SQL Server's protocol (TDS 7.4, no encryption) for System.Data.SqlClient. It
''' logs a client in to the MariaDB database with the user, password and database of its login,
''' runs each SQL batch as it is there and sends back the rows: integer columns as int, the
''' others as nvarchar, NULL as NULL. Its argument is the MariaDB server's connection string
''' (db/start.sh gives it). It is not SQL Server and does nothing more.
''' </summary>
Module Program
    Private MariaDb As String

    Sub Main(ByVal args() As String)
        MariaDb = args(0)
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' One connection until the client closes it (or an error closes it): PRELOGIN, LOGIN7, then
    ' SQL batches.
    Private Sub Serve(ByVal client As TcpClient)
        Dim db As MySqlConnection = Nothing
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim type As Byte
                Dim message() As Byte = ReadMessage(stream, type)
                Do While message IsNot Nothing
                    Select Case type
                        Case &H12
                            Send(stream, PreloginReply())
                        Case &H10
                            db = Login(message)
                            Send(stream, LoginReply())
                        Case &H1
                            Send(stream, RunBatch(db, message))
                    End Select
                    message = ReadMessage(stream, type)
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        Finally
            If db IsNot Nothing Then db.Dispose()
        End Try
    End Sub

    ' A message's packets joined; Nothing when the client has closed the connection.
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadExactly(stream, header) Then Return Nothing
            type = header(0)
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadExactly(stream, body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal buffer() As Byte) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim n As Integer = stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ' Sends a reply (type 4) in packets of at most 4096 bytes; status 1 marks the last.
    Private Sub Send(ByVal stream As Stream, ByVal reply() As Byte)
        Dim offset As Integer = 0
        Dim id As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, reply.Length - offset)
            Dim last As Boolean = offset + size = reply.Length
            Dim length As Integer = size + 8
            stream.Write({4, If(last, 1, 0), CByte(length >> 8), CByte(length And &HFF), 0, 0, id, 0}, 0, 8)
            stream.Write(reply, offset, size)
            offset += size
            id = CByte((id + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

    ' Options VERSION and ENCRYPTION, then the terminator; encryption 2: not supported.
    Private Function PreloginReply() As Byte()
        Return {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2}
    End Function

    ' Opens the MariaDB connection with the login's user, password and database.
    Private Function Login(ByVal message() As Byte) As MySqlConnection
        Dim builder As New MySqlConnectionStringBuilder(MariaDb)
        builder.UserID = LoginText(message, 40)
        Dim password() As Byte = LoginBytes(message, 44)
        For i As Integer = 0 To password.Length - 1
            Dim b As Integer = password(i) Xor &HA5
            password(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        builder.Password = Encoding.Unicode.GetString(password)
        builder.Database = LoginText(message, 68)
        Dim db As New MySqlConnection(builder.ConnectionString)
        db.Open()
        Return db
    End Function

    ' A LOGIN7 field: its offset and its length in characters stand at the given place.
    Private Function LoginBytes(ByVal login() As Byte, ByVal place As Integer) As Byte()
        Dim field(BitConverter.ToUInt16(login, place + 2) * 2 - 1) As Byte
        Array.Copy(login, BitConverter.ToUInt16(login, place), field, 0, field.Length)
        Return field
    End Function

    Private Function LoginText(ByVal login() As Byte, ByVal place As Integer) As String
        Return Encoding.Unicode.GetString(LoginBytes(login, place))
    End Function

    ' LOGINACK (interface 1, TDS 7.4) and DONE.
    Private Function LoginReply() As Byte()
        Dim reply As New BinaryWriter(New MemoryStream())
        Dim name() As Byte = Encoding.Unicode.GetBytes("SqlServer")
        reply.Write(CByte(&HAD))
        reply.Write(CUShort(10 + name.Length))
        reply.Write(New Byte() {1, &H74, 0, 0, 4, CByte(name.Length \ 2)})
        reply.Write(name)
        reply.Write(New Byte() {15, 0, 7, &HD0})
        WriteDone(reply, 0, 0, 0)
        Return CType(reply.BaseStream, MemoryStream).ToArray()
    End Function

    ' Runs the batch's text (after ALL_HEADERS) and answers each result set, then DONE with the
    ' rows the batch changed.
    Private Function RunBatch(ByVal db As MySqlConnection, ByVal batch() As Byte) As Byte()
        Dim headers As Integer = BitConverter.ToInt32(batch, 0)
        Dim sql As String = Encoding.Unicode.GetString(batch, headers, batch.Length - headers)
        Dim reply As New BinaryWriter(New MemoryStream())
        Using cmd As New MySqlCommand(sql, db), reader As MySqlDataReader = cmd.ExecuteReader()
            Do
                If reader.FieldCount > 0 Then WriteResult(reply, reader)
            Loop While reader.NextResult()
            WriteDone(reply, If(reader.RecordsAffected >= 0, &H10, 0), 0, Math.Max(reader.RecordsAffected, 0))
        End Using
        Return CType(reply.BaseStream, MemoryStream).ToArray()
    End Function

    ' One result set: COLMETADATA (integer columns as int, the others as nvarchar), a ROW a row
    ' and DONE with its row count.
    Private Sub WriteResult(ByVal reply As BinaryWriter, ByVal reader As MySqlDataReader)
        Dim isInt(reader.FieldCount - 1) As Boolean
        reply.Write(CByte(&H81))
        reply.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            Dim t As Type = reader.GetFieldType(i)
            isInt(i) = t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(UShort) OrElse t Is GetType(Byte) OrElse t Is GetType(SByte)
            reply.Write(0UI)
            reply.Write(CUShort(1))
            If isInt(i) Then
                reply.Write(New Byte() {&H26, 4})
            Else
                reply.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
            End If
            Dim name() As Byte = Encoding.Unicode.GetBytes(reader.GetName(i))
            reply.Write(CByte(name.Length \ 2))
            reply.Write(name)
        Next
        Dim rows As Long = 0
        While reader.Read()
            reply.Write(CByte(&HD1))
            For i As Integer = 0 To reader.FieldCount - 1
                If reader.IsDBNull(i) Then
                    If isInt(i) Then reply.Write(CByte(0)) Else reply.Write(UShort.MaxValue)
                ElseIf isInt(i) Then
                    reply.Write(CByte(4))
                    reply.Write(Convert.ToInt32(reader.GetValue(i)))
                Else
                    Dim text() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(reader.GetValue(i), CultureInfo.InvariantCulture))
                    reply.Write(CUShort(text.Length))
                    reply.Write(text)
                End If
            Next
            rows += 1
        End While
        WriteDone(reply, &H11, &HC1, rows)
    End Sub

    ' DONE: status (&H10 a count is given, &H1 more results follow), command (&HC1 a SELECT's,
    ' whose count is no change), row count.
    Private Sub WriteDone(ByVal reply As BinaryWriter, ByVal status As Integer, ByVal command As Integer, ByVal rows As Long)
        reply.Write(CByte(&HFD))
        reply.Write(CUShort(status))
        reply.Write(CUShort(command))
        reply.Write(rows)
    End Sub
End Module
