' Stand-in for Microsoft SQL Server: one TDS 7.4 client connection (PRELOGIN, LOGIN7, SQLBatch, attention),
' answered with the tokens SqlClient reads; batches run on the catalog's SQLite file.
Class TdsSession

    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly dataFolder As String
    Private packetSize As Integer = 4096
    Private db As SqliteConnection

    Sub New(client As TcpClient, dataFolder As String)
        Me.client = client
        Me.stream = client.GetStream()
        Me.dataFolder = dataFolder
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Dim reply As New MemoryStream
                Dim w As New BinaryWriter(reply)
                Select Case type
                    Case &H12 ' PRELOGIN: VERSION 11.0, ENCRYPTION 2 (not supported), terminator
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, 0, 0, 0, 0, 2})
                    Case &H10
                        Login(msg, w)
                    Case &H1 ' SQLBatch: ALL_HEADERS (its own length first), then UCS-2 text
                        Dim headers = BitConverter.ToInt32(msg, 0)
                        RunBatch(Encoding.Unicode.GetString(msg, headers, msg.Length - headers), w)
                    Case &H6 ' attention
                        WriteDone(w, &H20, 0, 0)
                    Case Else ' RPC and anything else
                        WriteError(w, 2812, 1, 16, "RPC not supported")
                        WriteDone(w, 2, 0, 0)
                End Select
                Send(reply.ToArray())
            Loop
        Catch ex As Exception
            ' the client went away
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

    ' LOGIN7: packet size at offset 8, the database (initial catalog) as offset/length at 68.
    Private Sub Login(msg As Byte(), w As BinaryWriter)
        Dim size = BitConverter.ToInt32(msg, 8)
        If size > 0 Then packetSize = size
        Dim catalog = Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, 68), 2 * BitConverter.ToUInt16(msg, 70))
        Dim file = Path.Combine(dataFolder, catalog & ".db")
        If Not IO.File.Exists(file) Then
            WriteError(w, 4060, 1, 11, "Cannot open database """ & catalog & """ requested by the login. The login failed.")
            WriteDone(w, 2, 0, 0)
            Return
        End If
        db = New SqliteConnection("Data Source=" & file)
        db.Open()
        ' ENVCHANGE database
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + 2 * catalog.Length))
        w.Write(CByte(1))
        WriteBText(w, catalog)
        WriteBText(w, "")
        ' ENVCHANGE collation (SqlClient needs one to send RPC parameters)
        w.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
        ' LOGINACK: interface 1, TDS 7.4, program name, version 11.0.0.0
        Dim name = "Microsoft SQL Server"
        w.Write(CByte(&HAD))
        w.Write(CUShort(10 + 2 * name.Length))
        w.Write(New Byte() {1, &H74, 0, 0, 4})
        WriteBText(w, name)
        w.Write(New Byte() {11, 0, 0, 0})
        WriteDone(w, 0, 0, 0)
    End Sub

    ' Runs the batch: a result (COLMETADATA, ROWs, DONE) per statement with columns, a DONE with the rows
    ' changed by the others, and a final DONE; an error ends the batch with ERROR and DONE (error).
    Private Sub RunBatch(sql As String, w As BinaryWriter)
        Try
            For Each part In SplitOnGo(sql)
                Using cmd As New SqliteCommand(Rewrite(part), db)
                    Using r = cmd.ExecuteReader()
                        Do
                            If r.FieldCount > 0 Then WriteResult(r, w)
                        Loop While r.NextResult()
                        If r.RecordsAffected >= 0 Then WriteDone(w, &H11, 0, r.RecordsAffected)
                    End Using
                End Using
            Next
            WriteDone(w, 0, 0, 0)
        Catch ex As Exception
            Dim text = ex.Message.Trim()
            text = text.Substring(text.LastIndexOf(vbLf) + 1)
            Dim missing = Regex.Match(text, "no such table: (\S+)")
            If missing.Success Then
                WriteError(w, 208, 1, 16, "Invalid object name '" & missing.Groups(1).Value & "'.")
            Else
                WriteError(w, 102, 1, 16, text)
            End If
            WriteDone(w, 2, 0, 0)
        End Try
    End Sub

    ' Column types from the first non-null value, else the declared type: integers as INTN 8, floats as
    ' FLTN 8, everything else as NVARCHAR(4000).
    Private Sub WriteResult(r As SqliteDataReader, w As BinaryWriter)
        Dim n = r.FieldCount
        Dim kinds(n - 1) As Char
        For i = 0 To n - 1
            kinds(i) = KindOf(r.GetFieldType(i))
        Next
        Dim rows As New List(Of Object())
        While r.Read()
            Dim values(n - 1) As Object
            r.GetValues(values)
            rows.Add(values)
        End While
        For i = 0 To n - 1
            For Each values In rows
                If Not IsDBNull(values(i)) Then
                    kinds(i) = KindOf(values(i).GetType())
                    Exit For
                End If
            Next
        Next

        w.Write(CByte(&H81))
        w.Write(CUShort(n))
        For i = 0 To n - 1
            w.Write(0) ' user type
            w.Write(CUShort(1)) ' flags: nullable
            Select Case kinds(i)
                Case "I"c : w.Write(New Byte() {&H26, 8})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case Else : w.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
            End Select
            WriteBText(w, r.GetName(i))
        Next

        For Each values In rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1
                Dim v = values(i)
                If kinds(i) = "S"c Then
                    If IsDBNull(v) Then
                        w.Write(&HFFFFUS)
                    Else
                        Dim s = If(TypeOf v Is DateTime, CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff"),
                                   Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        If s.Length > 4000 Then s = s.Substring(0, 4000)
                        w.Write(CUShort(2 * s.Length))
                        w.Write(Encoding.Unicode.GetBytes(s))
                    End If
                ElseIf IsDBNull(v) Then
                    w.Write(CByte(0))
                Else
                    w.Write(CByte(8))
                    If kinds(i) = "I"c Then w.Write(Convert.ToInt64(v)) Else w.Write(Convert.ToDouble(v))
                End If
            Next
        Next
        WriteDone(w, &H11, &HC1, rows.Count)
    End Sub

    Private Shared Function KindOf(t As Type) As Char
        If t Is GetType(Long) OrElse t Is GetType(Integer) OrElse t Is GetType(Short) OrElse
           t Is GetType(Byte) OrElse t Is GetType(Boolean) Then Return "I"c
        If t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal) Then Return "F"c
        Return "S"c
    End Function

    ' DONE: status (0x01 more, 0x02 error, 0x10 count, 0x20 attention), command, row count.
    Private Shared Sub WriteDone(w As BinaryWriter, status As Integer, command As Integer, count As Long)
        w.Write(CByte(&HFD))
        w.Write(CUShort(status))
        w.Write(CUShort(command))
        w.Write(count)
    End Sub

    ' ERROR: number, state, class, message, server, procedure, line.
    Private Shared Sub WriteError(w As BinaryWriter, number As Integer, state As Byte, severity As Byte, text As String)
        Dim server = Environment.MachineName
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + 2 * text.Length + 1 + 2 * server.Length + 1 + 4))
        w.Write(number)
        w.Write(state)
        w.Write(severity)
        w.Write(CUShort(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
        WriteBText(w, server)
        WriteBText(w, "")
        w.Write(1)
    End Sub

    ' B_VARCHAR: length in characters (one byte), UCS-2 text.
    Private Shared Sub WriteBText(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ' A message: packets (header type, status, length big-endian, ...) until the end-of-message bit.
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            type = header(0)
            Dim data(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Function ReadFully(buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim got = stream.Read(buffer, done, buffer.Length - done)
            If got = 0 Then Return False
            done += got
        End While
        Return True
    End Function

    ' A reply as tabular-result packets (type 4) of at most the packet size, the last one end-of-message.
    Private Sub Send(reply As Byte())
        Dim pos As Integer = 0, id As Integer = 1
        Do
            Dim count = Math.Min(packetSize - 8, reply.Length - pos)
            Dim last = (pos + count = reply.Length)
            Dim length = count + 8
            stream.Write(New Byte() {4, CByte(If(last, 1, 0)), CByte(length \ 256), CByte(length Mod 256), 0, 0, CByte(id Mod 256), 0}, 0, 8)
            stream.Write(reply, pos, count)
            pos += count
            id += 1
            If last Then Exit Do
        Loop
    End Sub

End Class
