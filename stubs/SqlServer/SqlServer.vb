'
' Stand-in for SQL Server, for running and testing the site where no SQL Server can be had. It is
' not SQL Server: a small TDS 7.4 server on 127.0.0.1 that hands each query to SQLite (Mono's
' Mono.Data.Sqlite), translating only @@IDENTITY and INT IDENTITY(1,1). It speaks as much TDS as
' System.Data.SqlClient uses for the site: prelogin without encryption, login (any user), SQL
' batches, sp_executesql with parameters, result sets, row counts and errors.
'
' Usage: mono SqlServer.exe PORT DATABASE_FILE [SCRIPT.sql ...]
' The database file is made anew and the scripts are run on it before the server listens.
'
Module SqlServer

    Private DbFile As String

    ' SQL collation (Latin1_General_CI_AS)
    Private ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private Const PacketSize As Integer = 4096

    Sub Main(ByVal args As String())
        DbFile = Path.GetFullPath(args(1))
        If File.Exists(DbFile) Then File.Delete(DbFile)
        Using db As SqliteConnection = OpenDb()
            For Each script As String In args.Skip(2)
                Using cmd As New SqliteCommand(Translate(File.ReadAllText(script)), db)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' One SQLite connection per client connection, with the database as schema dbo
    Private Function OpenDb() As SqliteConnection
        Dim db As New SqliteConnection("Data Source=:memory:")
        db.Open()
        Using cmd As New SqliteCommand("ATTACH DATABASE @file AS dbo", db)
            cmd.Parameters.AddWithValue("@file", DbFile)
            cmd.ExecuteNonQuery()
        End Using
        Using cmd As New SqliteCommand("PRAGMA busy_timeout = 10000", db)
            cmd.ExecuteNonQuery()
        End Using
        Return db
    End Function

    Private Function Translate(ByVal sql As String) As String
        sql = RegularExpressions.Regex.Replace(sql, "@@IDENTITY", "last_insert_rowid()", RegularExpressions.RegexOptions.IgnoreCase)
        Return RegularExpressions.Regex.Replace(sql, "\bINT\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", "INTEGER", RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Dim db As SqliteConnection = Nothing
        Try
            Using client
                Dim s As NetworkStream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim msg As Byte() = ReadMessage(s, type)
                    If msg Is Nothing Then Exit Do
                    Select Case type
                        Case &H12 ' prelogin
                            Send(s, PreloginReply())
                        Case &H10 ' login
                            If db Is Nothing Then db = OpenDb()
                            ' Login succeeds for any user name and password, and the login
                            ' packet's contents are never read, unlike SQL Server, which checks
                            ' the credentials and refuses a wrong login.
                            Send(s, LoginReply())
                        Case &H1 ' SQL batch, after its headers
                            Dim skip As Integer = BitConverter.ToInt32(msg, 0)
                            Send(s, Execute(db, Encoding.Unicode.GetString(msg, skip, msg.Length - skip), New List(Of SqliteParameter)))
                        Case &H3 ' remote procedure call
                            Send(s, ExecuteRpc(db, msg))
                    End Select
                Loop
            End Using
        Catch e As IOException
            ' the client went away
        Finally
            If db IsNot Nothing Then db.Dispose()
        End Try
    End Sub

    ' A whole message: its packets' payloads up to the one with the end-of-message bit
    Private Function ReadMessage(ByVal s As Stream, ByRef type As Byte) As Byte()
        Dim msg As New MemoryStream
        Do
            Dim header As Byte() = ReadBytes(s, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim payload As Byte() = ReadBytes(s, (header(2) * 256 + header(3)) - 8)
            If payload Is Nothing Then Return Nothing
            msg.Write(payload, 0, payload.Length)
            If (header(1) And 1) = 1 Then Return msg.ToArray()
        Loop
    End Function

    Private Function ReadBytes(ByVal s As Stream, ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim n As Integer = 0
        Do While n < count
            Dim got As Integer = s.Read(buf, n, count - n)
            If got = 0 Then Return Nothing
            n += got
        Loop
        Return buf
    End Function

    ' A reply message, in packets of at most PacketSize bytes
    Private Sub Send(ByVal s As Stream, ByVal data As Byte())
        Dim pos As Integer = 0
        Dim id As Byte = 1
        Do
            Dim n As Integer = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last As Boolean = pos + n = data.Length
            Dim header As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) \ 256), CByte((n + 8) Mod 256), 0, 0, id, 0}
            s.Write(header, 0, 8)
            s.Write(data, pos, n)
            pos += n
            id = CByte((id + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    Private Function PreloginReply() As Byte()
        ' Options (token, offset, length): version, encryption, instance, thread id, MARS; then their data
        Return New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0, 0}
    End Function

    Private Function LoginReply() As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        ' ENVCHANGE: SQL collation
        w.Write(CByte(&HE3))
        w.Write(CUShort(8))
        w.Write(New Byte() {7, 5})
        w.Write(Collation)
        w.Write(CByte(0))
        ' LOGINACK: SQL interface, TDS 7.4, program name and version
        Dim name As String = "SQL Server stand-in"
        w.Write(CByte(&HAD))
        w.Write(CUShort(1 + 4 + 1 + name.Length * 2 + 4))
        w.Write(New Byte() {1, &H74, 0, 0, 4, CByte(name.Length)})
        w.Write(Encoding.Unicode.GetBytes(name))
        w.Write(New Byte() {15, 0, 7, &HD0})
        WriteDone(w, 0, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal status As UShort, ByVal count As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CUShort(0))
        w.Write(count)
    End Sub

    ' sp_executesql (procedure id 10): @stmt, @params, then the statement's parameters
    Private Function ExecuteRpc(ByVal db As SqliteConnection, ByVal msg As Byte()) As Byte()
        Dim p As Integer = BitConverter.ToInt32(msg, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(msg, p)
        p += 2
        Dim proc As String = "10"
        If nameLength = &HFFFF Then
            proc = BitConverter.ToUInt16(msg, p).ToString()
            p += 2
        Else
            proc = Encoding.Unicode.GetString(msg, p, nameLength * 2)
            p += nameLength * 2
        End If
        p += 2 ' option flags
        Dim values As New List(Of SqliteParameter)
        Do While p < msg.Length
            Dim name As String = Encoding.Unicode.GetString(msg, p + 1, msg(p) * 2)
            p += 1 + msg(p) * 2 + 1 ' name and status
            values.Add(New SqliteParameter(name, ReadValue(msg, p)))
        Loop
        ' Only sp_executesql is run, given either by its procedure id or by name. Any other
        ' procedure, system ones included, is answered with an error, where SQL Server would run
        ' it if it exists.
        If proc <> "10" AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Return ErrorReply("Could not find stored procedure '" & proc & "'.")
        End If
        ' The @params declaration, which is the second value, is skipped. The statement's
        ' parameters bind to SQLite by name with the types they arrived in, unlike SQL Server,
        ' which checks each value against its declared type.
        Return Execute(db, CStr(values(0).Value), values.Skip(2).ToList())
    End Function

    ' A parameter's TYPE_INFO and value
    Private Function ReadValue(ByVal msg As Byte(), ByRef p As Integer) As Object
        Dim type As Byte = msg(p)
        Select Case type
            Case &H26, &H68, &H6F ' INTN, BITN, DATETIMN
                Dim length As Integer = msg(p + 2)
                p += 3 + length
                Dim v As Integer = p - length
                If length = 0 Then Return DBNull.Value
                If type = &H68 Then Return msg(v) <> 0
                If type = &H6F Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(msg, v)).AddMilliseconds(BitConverter.ToUInt32(msg, v + 4) * 10.0 / 3.0)
                If length = 8 Then Return BitConverter.ToInt64(msg, v)
                If length = 4 Then Return BitConverter.ToInt32(msg, v)
                If length = 2 Then Return BitConverter.ToInt16(msg, v)
                Return msg(v)
            Case &HE7, &HEF ' NVARCHAR, NCHAR
                Dim maxLength As Integer = BitConverter.ToUInt16(msg, p + 1)
                p += 3 + 5
                If maxLength <> &HFFFF Then
                    Dim length As Integer = BitConverter.ToUInt16(msg, p)
                    p += 2
                    If length = &HFFFF Then Return DBNull.Value
                    p += length
                    Return Encoding.Unicode.GetString(msg, p - length, length)
                End If
                ' PLP: total length, then chunks up to an empty one
                Dim total As ULong = BitConverter.ToUInt64(msg, p)
                p += 8
                If total = ULong.MaxValue Then Return DBNull.Value
                Dim text As New StringBuilder
                Do
                    Dim chunk As Integer = BitConverter.ToInt32(msg, p)
                    p += 4
                    If chunk = 0 Then Return text.ToString()
                    text.Append(Encoding.Unicode.GetString(msg, p, chunk))
                    p += chunk
                Loop
            Case Else
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    ' Run one statement; its rows or its row count, or the error
    Private Function Execute(ByVal db As SqliteConnection, ByVal sql As String, ByVal params As List(Of SqliteParameter)) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Try
            Using cmd As New SqliteCommand(Translate(sql), db)
                cmd.Parameters.AddRange(params.ToArray())
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    If r.FieldCount = 0 Then
                        ' Only one result set goes back. If the first statement gives no columns,
                        ' the rows of any later statements are read and dropped; if it gives
                        ' columns, only its own rows are sent. SQL Server sends every result set
                        ' of a batch.
                        Do While r.NextResult()
                        Loop
                        WriteDone(w, If(r.RecordsAffected >= 0, &H10US, 0US), Math.Max(r.RecordsAffected, 0))
                    Else
                        WriteResult(w, r)
                    End If
                End Using
            End Using
        Catch e As Exception
            ' SQLite's own exception text becomes the error message, so a client sees SQLite's
            ' wording where SQL Server would send its own error number and message.
            Return ErrorReply(e.Message)
        End Try
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    ' Column kinds: I int, L bigint, B bit, D datetime, S nvarchar(max)
    Private Function KindOf(ByVal declared As String, ByVal sample As Object) As Char
        Dim d As String = Convert.ToString(declared).ToUpperInvariant()
        If d = "INT" Then Return "I"c
        If d = "INTEGER" OrElse d = "BIGINT" Then Return "L"c
        If d = "BIT" Then Return "B"c
        If d.StartsWith("DATE") Then Return "D"c
        If d.Contains("CHAR") OrElse d.Contains("TEXT") Then Return "S"c
        If TypeOf sample Is Long OrElse TypeOf sample Is Integer Then Return "L"c
        ' A column with no recognised declared type whose first non-null value is a REAL or
        ' decimal is sent as nvarchar(max) text. SQL Server would send it with its numeric type.
        Return "S"c
    End Function

    ' COLMETADATA, the rows (read whole first, which frees SQLite's lock) and DONE with the count
    Private Sub WriteResult(ByVal w As BinaryWriter, ByVal r As SqliteDataReader)
        Dim rows As New List(Of Object())
        Do While r.Read()
            Dim row(r.FieldCount - 1) As Object
            r.GetValues(row)
            rows.Add(row)
        Loop
        Dim kinds(r.FieldCount - 1) As Char
        w.Write(CByte(&H81))
        w.Write(CUShort(r.FieldCount))
        For i As Integer = 0 To r.FieldCount - 1
            Dim col As Integer = i
            kinds(i) = KindOf(r.GetDataTypeName(i), rows.Select(Function(row) row(col)).FirstOrDefault(Function(v) Not IsDBNull(v)))
            w.Write(0UI) ' user type
            ' Every column is reported as nullable, whatever its NOT NULL constraint, unlike SQL
            ' Server, which reports each column's real nullability.
            w.Write(CUShort(1)) ' nullable
            Select Case kinds(i)
                Case "I"c : w.Write(New Byte() {&H26, 4})
                Case "L"c : w.Write(New Byte() {&H26, 8})
                Case "B"c : w.Write(New Byte() {&H68, 1})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(New Byte() {&HE7, &HFF, &HFF})
                    w.Write(Collation)
            End Select
            w.Write(CByte(r.GetName(i).Length))
            w.Write(Encoding.Unicode.GetBytes(r.GetName(i)))
        Next
        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                WriteValue(w, kinds(i), row(i))
            Next
        Next
        WriteDone(w, &H10, rows.Count)
    End Sub

    Private Sub WriteValue(ByVal w As BinaryWriter, ByVal kind As Char, ByVal v As Object)
        If IsDBNull(v) OrElse v Is Nothing Then
            If kind = "S"c Then w.Write(ULong.MaxValue) Else w.Write(CByte(0))
            Return
        End If
        Select Case kind
            Case "I"c
                w.Write(CByte(4))
                w.Write(Convert.ToInt32(v))
            Case "L"c
                w.Write(CByte(8))
                w.Write(Convert.ToInt64(v))
            Case "B"c
                w.Write(CByte(1))
                w.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case "D"c
                Dim dt As DateTime = Convert.ToDateTime(v)
                w.Write(CByte(8))
                w.Write(CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays))
                w.Write(CUInt(Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Else
                Dim bytes As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                w.Write(CULng(bytes.Length))
                If bytes.Length > 0 Then
                    w.Write(bytes.Length)
                    w.Write(bytes)
                End If
                w.Write(0)
        End Select
    End Sub

    ' ERROR (number 50000, class 16) and DONE with the error bit
    Private Function ErrorReply(ByVal message As String) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Dim server As String = "stand-in"
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(50000)
        w.Write(New Byte() {1, 16})
        w.Write(CUShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        w.Write(CByte(server.Length))
        w.Write(Encoding.Unicode.GetBytes(server))
        w.Write(CByte(0))
        w.Write(1)
        WriteDone(w, 2, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

End Module
