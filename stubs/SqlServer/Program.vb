' Stand-in for Microsoft SQL Server: listens for SqlClient (TDS 7.4) on a loopback port and runs every
' batch on SQLite, one file <dataFolder>/<catalog>.db per catalog.
'   SqlServerStandIn.exe <port> <dataFolder>       serve until killed
'   SqlServerStandIn.exe --run <dbFile> <sqlFile>  run a T-SQL script on that SQLite file, then exit
Module Program

    Function Main(args As String()) As Integer
        If args.Length = 3 AndAlso args(0) = "--run" Then
            Try
                Using conn As New SqliteConnection("Data Source=" & args(1))
                    conn.Open()
                    For Each part In SplitOnGo(File.ReadAllText(args(2)))
                        Using cmd As New SqliteCommand(Rewrite(part), conn)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
                Return 0
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Return 1
            End Try
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient(), args(1))
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

    ' Script parts between lines that are just GO; blank parts are dropped.
    Function SplitOnGo(sql As String) As List(Of String)
        Dim parts As New List(Of String)
        For Each part In Regex.Split(sql, "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            If part.Trim() <> "" Then parts.Add(part)
        Next
        Return parts
    End Function

    ' T-SQL to SQLite: ServerProperty('machinename') becomes this machine's name, and the text columns of
    ' CREATE TABLE get COLLATE NOCASE (SQL Server's default collation ignores case); (MAX) is dropped.
    Function Rewrite(sql As String) As String
        sql = Regex.Replace(sql, "ServerProperty\s*\(\s*'machinename'\s*\)",
                            "'" & Environment.MachineName.Replace("'", "''") & "'", RegexOptions.IgnoreCase)
        Dim textColumn As New Regex("(?<=[(,]\s*(\[[^\]]*\]|""[^""]*""|\w+)\s+)" &
                                    "(N?(VAR)?CHAR(\s*\(\s*(\d+|MAX)\s*\))?|N?TEXT)(?!\w|\s*\(|\s*COLLATE)",
                                    RegexOptions.IgnoreCase)
        Dim pos As Integer = 0
        Do
            Dim m = Regex.Match(sql.Substring(pos), "\bCREATE\s+TABLE\b", RegexOptions.IgnoreCase)
            If Not m.Success Then Exit Do
            Dim start = sql.IndexOf("("c, pos + m.Index)
            If start < 0 Then Exit Do
            ' the column list ends at the bracket that closes the first one (quoted text skipped)
            Dim depth As Integer = 0, quoted As Boolean = False, i As Integer
            For i = start To sql.Length - 1
                If sql(i) = "'"c Then
                    quoted = Not quoted
                ElseIf Not quoted AndAlso sql(i) = "("c Then
                    depth += 1
                ElseIf Not quoted AndAlso sql(i) = ")"c Then
                    depth -= 1
                    If depth = 0 Then Exit For
                End If
            Next
            Dim body = sql.Substring(start, Math.Min(i + 1, sql.Length) - start)
            Dim newBody = textColumn.Replace(Regex.Replace(body, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase), "$0 COLLATE NOCASE")
            sql = sql.Substring(0, start) & newBody & sql.Substring(start + body.Length)
            pos = start + newBody.Length
        Loop
        Return sql
    End Function

End Module
