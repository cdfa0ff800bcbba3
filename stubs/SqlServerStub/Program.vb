' Stand-in for SQL Server, which can't be had here (see the README).
' It listens on 127.0.0.1 at the port given as its first argument and speaks the part of
' TDS 7.4 that Mono's System.Data.SqlClient uses: pre-login (no encryption), login (every
' user and password accepted, the database name ignored), SQL batches, sp_executesql RPC
' calls, result sets, row counts, and errors. Each statement is handed on to SQLite, in one
' database file made anew on start from seed.sql beside this program.
Module Program

    Private Const PacketSize As Integer = 4096
    ' the collation sent for character data (Latin1_General, case-insensitive)
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly DbLock As New Object
    Private _connectionString As String

    Sub Main(args As String())
        ' the port first: a stand-in that can't have it leaves the database of the one that holds it alone
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        Try
            listener.Start()
        Catch ex As SocketException
            Console.Error.WriteLine("SQL Server stand-in not started: 127.0.0.1:" & args(0) & ": " & ex.Message)
            Environment.Exit(1)
        End Try

        Dim dbPath As String = Path.Combine(AppContext.BaseDirectory, "stub.db")
        ' The database is rebuilt from seed.sql on every start, so rows written by clients do not
        ' survive a restart, unlike on SQL Server.
        File.Delete(dbPath)
        _connectionString = "Data Source=" & dbPath
        Using db As New SqliteConnection(_connectionString)
            db.Open()
            Using cmd As SqliteCommand = db.CreateCommand()
                cmd.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "seed.sql"))
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ' One client connection: a message in, its answer out, until the client closes.
    Private Sub Serve(client As TcpClient)
        ' Every connection opens the same SQLite file, and Execute holds one shared lock.
        ' Statements from different clients therefore run strictly one at a time, whereas SQL
        ' Server runs sessions concurrently.
        Using connection As TcpClient = client, db As New SqliteConnection(_connectionString)
            db.Open()
            Dim stream As NetworkStream = connection.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message As Byte() = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Dim answer As New MemoryStream
                    Select Case type
                        Case &H12 : WritePreLogin(answer)
                        Case &H10 : WriteLoginAck(answer, message)
                        Case &H1 : Execute(db, answer, SqlBatchText(message), New List(Of SqliteParameter), False)
                        Case &H3 : ExecuteRpc(db, answer, message)
                        Case &H6 : WriteDone(answer, &HFD, &H20, 0)
                        Case Else : WriteError(answer, "message type " & type & " is not served by the stand-in", &HFD)
                    End Select
                    WriteMessage(stream, answer.ToArray())
                Loop
            Catch ex As IOException
                ' the client went away
            End Try
        End Using
    End Sub

#Region "packets"
    Private Function ReadExact(stream As Stream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(buffer, done, count - done)
            If n = 0 Then Return Nothing
            done += n
        End While
        Return buffer
    End Function

    ' Reads the packets of one message up to the one marked end-of-message.
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Do
            Dim header As Byte() = ReadExact(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body As Byte() = ReadExact(stream, (CInt(header(2)) << 8 Or header(3)) - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Return message.ToArray()
        Loop
    End Function

    ' Sends a tabular-result message cut into packets.
    Private Sub WriteMessage(stream As Stream, data As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim total As Integer = size + 8
            stream.Write({&H4, If(last, CByte(1), CByte(0)), CByte(total >> 8), CByte(total And &HFF), 0, 0, packetId, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub
#End Region

#Region "pre-login and login"
    Private Sub WritePreLogin(answer As MemoryStream)
        ' options VERSION, ENCRYPTION (not supported), INSTOPT and MARS (off), then their data
        answer.Write({0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                      16, 0, 0, 0, 0, 0, 2, 0, 0})
    End Sub

    Private Sub WriteLoginAck(answer As MemoryStream, login As Byte())
        Dim w As New BinaryWriter(answer, Encoding.Unicode, True)
        Dim dbOffset As Integer = BitConverter.ToUInt16(login, 68)
        Dim database As String = Encoding.Unicode.GetString(login, dbOffset, BitConverter.ToUInt16(login, 70) * 2)
        WriteEnvChange(w, 1, database)
        WriteEnvChange(w, 4, PacketSize.ToString())
        ' the collation change carries bytes, not text
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + Collation.Length)) : w.Write(CByte(7))
        w.Write(CByte(Collation.Length)) : w.Write(Collation) : w.Write(CByte(0))
        Dim name As String = "SqlServerStub"
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + name.Length * 2 + 4))
        w.Write(CByte(1)) : w.Write(New Byte() {&H74, 0, 0, 4})
        WriteBVarChar(w, name)
        w.Write(New Byte() {16, 0, 0, 0})
        WriteDone(answer, &HFD, 0, 0)
    End Sub

    Private Sub WriteEnvChange(w As BinaryWriter, type As Byte, value As String)
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + 4 * value.Length))
        w.Write(type) : WriteBVarChar(w, value) : WriteBVarChar(w, value)
    End Sub
#End Region

#Region "requests"
    ' A SQL batch: the text after ALL_HEADERS.
    Private Function SqlBatchText(message As Byte()) As String
        Dim headers As Integer = BitConverter.ToInt32(message, 0)
        Return Encoding.Unicode.GetString(message, headers, message.Length - headers)
    End Function

    ' An RPC call: only sp_executesql (procedure id 10), with its statement, its parameter
    ' declarations and the parameters' values.
    Private Sub ExecuteRpc(db As SqliteConnection, answer As MemoryStream, message As Byte())
        Dim r As New BinaryReader(New MemoryStream(message), Encoding.Unicode)
        r.BaseStream.Position = BitConverter.ToInt32(message, 0)
        Dim nameLength As UShort = r.ReadUInt16()
        Dim procedure As String = If(nameLength = &HFFFF, "#" & r.ReadUInt16(), New String(r.ReadChars(nameLength)))
        If procedure <> "#10" AndAlso procedure.ToLowerInvariant() <> "sp_executesql" Then
            WriteError(answer, "procedure " & procedure & " is not served by the stand-in", &HFE)
            Return
        End If
        r.ReadUInt16()
        Dim values As New List(Of Object)
        Dim parameters As New List(Of SqliteParameter)
        While r.BaseStream.Position < r.BaseStream.Length
            Dim name As String = New String(r.ReadChars(r.ReadByte()))
            r.ReadByte()
            Dim value As Object = ReadValue(r)
            values.Add(value)
            If values.Count > 2 Then parameters.Add(New SqliteParameter(name, value))
        End While
        Execute(db, answer, CStr(values(0)), parameters, True)
    End Sub

    ' Reads one parameter's TYPE_INFO and value, for the types that the project's AddWithValue
    ' calls send: Integer and Long (INTN), String (NVARCHAR).
    Private Function ReadValue(r As BinaryReader) As Object
        Dim type As Byte = r.ReadByte()
        Select Case type
            Case &H26
                r.ReadByte()
                Dim length As Byte = r.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim data As Byte() = r.ReadBytes(length)
                Return If(length = 4, CLng(BitConverter.ToInt32(data, 0)), BitConverter.ToInt64(data, 0))
            Case &HE7
                r.ReadUInt16() : r.ReadBytes(5)
                Dim length As UShort = r.ReadUInt16()
                If length = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(length))
            Case Else
                ' SQL Server accepts DateTime, Decimal and other parameter types. Here any type
                ' other than INTN or NVARCHAR raises NotSupportedException.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2") & " is not served by the stand-in")
        End Select
    End Function
#End Region

#Region "execution and results"
    Private Sub Execute(db As SqliteConnection, answer As MemoryStream, sql As String, parameters As List(Of SqliteParameter), rpc As Boolean)
        Dim doneToken As Byte = If(rpc, CByte(&HFF), CByte(&HFD))
        SyncLock DbLock
            Try
                Using cmd As SqliteCommand = db.CreateCommand()
                    ' The statement text reaches SQLite unchanged. T-SQL that SQLite does not
                    ' know, such as TOP or GETDATE(), comes back as an error where SQL Server
                    ' would run it.
                    cmd.CommandText = sql
                    cmd.Parameters.AddRange(parameters)
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        Do
                            If reader.FieldCount > 0 Then WriteResultSet(answer, reader, doneToken)
                        Loop While reader.NextResult()
                        If reader.RecordsAffected >= 0 Then
                            WriteDone(answer, doneToken, If(rpc, &H11US, &H10US), reader.RecordsAffected)
                        ElseIf Not rpc Then
                            WriteDone(answer, doneToken, 0, 0)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                answer.SetLength(0)
                WriteError(answer, ex.Message, If(rpc, CByte(&HFE), CByte(&HFD)))
                Return
            End Try
        End SyncLock
        If rpc Then
            answer.WriteByte(&H79) : answer.Write(BitConverter.GetBytes(0))
            WriteDone(answer, &HFE, 0, 0)
        End If
    End Sub

    ' The SQL Server type a SQLite column is sent as: bigint, bit or nvarchar.
    Private Function ColumnType(reader As SqliteDataReader, i As Integer) As Byte
        Dim name As String = reader.GetDataTypeName(i).ToUpperInvariant()
        If name.Contains("BIT") OrElse name.Contains("BOOL") Then Return &H68
        If name.Contains("INT") Then Return &H26
        ' Any other declared type, such as REAL or DATETIME, is sent as nvarchar text. The client
        ' reads strings where SQL Server would send numbers or dates.
        Return &HE7
    End Function

    Private Sub WriteResultSet(answer As MemoryStream, reader As SqliteDataReader, doneToken As Byte)
        Dim w As New BinaryWriter(answer, Encoding.Unicode, True)
        Dim types(reader.FieldCount - 1) As Byte
        w.Write(CByte(&H81)) : w.Write(CUShort(reader.FieldCount))
        For i As Integer = 0 To reader.FieldCount - 1
            types(i) = ColumnType(reader, i)
            w.Write(0UI) : w.Write(CUShort(1)) : w.Write(types(i))
            Select Case types(i)
                Case &H26 : w.Write(CByte(8))
                Case &H68 : w.Write(CByte(1))
                Case Else : w.Write(CUShort(8000)) : w.Write(Collation)
            End Select
            WriteBVarChar(w, reader.GetName(i))
        Next
        Dim rows As Integer = 0
        While reader.Read()
            rows += 1
            w.Write(CByte(&HD1))
            For i As Integer = 0 To reader.FieldCount - 1
                Dim value As Object = reader.GetValue(i)
                If IsDBNull(value) Then
                    If types(i) = &HE7 Then w.Write(&HFFFFUS) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case types(i)
                    Case &H26 : w.Write(CByte(8)) : w.Write(CLng(value))
                    Case &H68 : w.Write(CByte(1)) : w.Write(If(CLng(value) <> 0, CByte(1), CByte(0)))
                    Case Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                        w.Write(CUShort(text.Length)) : w.Write(text)
                End Select
            Next
        End While
        WriteDone(answer, doneToken, &H11, rows)
    End Sub

    ' DONE (FD), DONEPROC (FE) or DONEINPROC (FF) with its status and row count.
    Private Sub WriteDone(answer As MemoryStream, token As Byte, status As UShort, rows As Long)
        answer.WriteByte(token)
        answer.Write(BitConverter.GetBytes(status))
        answer.Write(BitConverter.GetBytes(0US))
        answer.Write(BitConverter.GetBytes(rows))
    End Sub

    ' An ERROR token of severity 16, which the client raises as SqlException, then the closing DONE.
    Private Sub WriteError(answer As MemoryStream, message As String, doneToken As Byte)
        Dim w As New BinaryWriter(answer, Encoding.Unicode, True)
        Dim server As String = "SqlServerStub"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        ' Every failure carries error number 50000, state 1 and severity 16. SqlException.Number
        ' is always 50000 here, unlike SQL Server, which sends the specific error number.
        w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(message.Length)) : w.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarChar(w, server) : WriteBVarChar(w, "")
        w.Write(1)
        WriteDone(answer, doneToken, &H2, 0)
    End Sub

    Private Sub WriteBVarChar(w As BinaryWriter, text As String)
        w.Write(CByte(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
    End Sub
#End Region

End Module
