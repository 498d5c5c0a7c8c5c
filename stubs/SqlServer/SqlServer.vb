' Stand-in for Microsoft SQL Server, which can't run here. It is no part of the module: it lets the
' reports be tried and tested. It listens on 127.0.0.1 at the port it is given, keeps its data in the
' SQLite file it is given (through Mono.Data.Sqlite), runs the .sql files named after them at start,
' and answers SqlClient over TDS: prelogin, login (any user), SQL batches and sp_executesql calls
' with nvarchar and int values. Every answer comes from SQLite; the T-SQL forms that SQLite lacks are
' rewritten before a statement runs.
' Usage: mono SqlServer.exe port database-file [file.sql ...]
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' Start opens one SQLite connection, runs the scripts through Rewrite, then gives each accepted
''' client its own thread running Serve. Serve reads a whole message, writes the answer for its type
''' into a memory buffer, and Send splits that buffer into packets. Batches and sp_executesql calls
''' both end in Execute, which runs under dbLock on the shared connection and hands its rows to
''' WriteResult.
''' </summary>
Public Module SqlServerStandIn
    Private db As SqliteConnection
    Private ReadOnly dbLock As New Object

    Sub Main(ByVal args() As String)
        Start(CInt(args(0)), args(1), args.Skip(2).ToArray())
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Opens the SQLite file, runs the .sql files and serves clients on a background thread.</summary>
    Public Sub Start(ByVal port As Integer, ByVal dbFile As String, ByVal sqlFiles() As String)
        db = New SqliteConnection("Data Source=" & dbFile)
        db.Open()
        For Each sqlFile As String In sqlFiles
            Using cmd As New SqliteCommand(Rewrite(File.ReadAllText(sqlFile)), db)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim acceptor As New Thread(Sub()
                                       Do
                                           Dim client As TcpClient = listener.AcceptTcpClient()
                                           Dim worker As New Thread(Sub() Serve(client))
                                           worker.IsBackground = True
                                           worker.Start()
                                       Loop
                                   End Sub)
        acceptor.IsBackground = True
        acceptor.Start()
    End Sub

    ''' <summary>SQLite reads the project's T-SQL once ISNULL, LEN and CONVERT(...,112) are rewritten.</summary>
    Public Function Rewrite(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\bisnull\(", "ifnull(", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\blen\(", "length(", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\bconvert\(\s*varchar\(8\)\s*,\s*([^,()]+?)\s*,\s*112\s*\)", "strftime('%Y%m%d',$1)", RegexOptions.IgnoreCase)
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim payload As Byte() = ReadMessage(stream, type)
                    If payload Is Nothing Then Exit Do
                    Dim answer As New BinaryWriter(New MemoryStream)
                    Select Case type
                        Case &H12 : WritePrelogin(answer)
                        Case &H10 : WriteLogin(answer)
                        Case &H1 : RunBatch(payload, answer)
                        Case &H3 : RunRpc(payload, answer)
                        Case Else : WriteError(answer, "Message type " & type & " is not supported.")
                    End Select
                    Send(stream, CType(answer.BaseStream, MemoryStream).ToArray())
                Loop
            Catch ex As IOException
                ' The client went away.
            End Try
        End Using
    End Sub

    ' ---- Packets ----

    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3) - 8
            body.Write(ReadExactly(stream, length), 0, length)
            If (header(1) And 1) <> 0 Then Return body.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n <= 0 Then
                If done = 0 Then Return Nothing
                Throw New IOException("The message ended early.")
            End If
            done += n
        End While
        Return data
    End Function

    Private Sub Send(ByVal stream As Stream, ByVal message As Byte())
        Const room As Integer = 4096 - 8
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(room, message.Length - offset)
            Dim last As Boolean = offset + size >= message.Length
            Dim total As Integer = size + 8
            Dim header As Byte() = {&H4, CByte(If(last, 1, 0)), CByte(total \ 256), CByte(total Mod 256), 0, 0, packetId, 0}
            stream.Write(header, 0, 8)
            stream.Write(message, offset, size)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
    End Sub

    ' ---- Handshake ----

    Private Sub WritePrelogin(ByVal w As BinaryWriter)
        ' Option table: VERSION at 21 (6 bytes), ENCRYPTION at 27 (1), THREADID at 28 (4), MARS at 32 (1).
        w.Write(New Byte() {&H0, 0, 21, 0, 6, &H1, 0, 27, 0, 1, &H3, 0, 28, 0, 4, &H4, 0, 32, 0, 1, &HFF})
        w.Write(New Byte() {&HF, 0, &H7, &HD0, 0, 0}) ' version
        w.Write(CByte(2))                              ' encryption not supported
        w.Write(0)                                     ' thread id
        w.Write(CByte(0))                              ' no MARS
    End Sub

    Private Sub WriteLogin(ByVal w As BinaryWriter)
        ' The login message is never read, so the database is reported as erp whatever the
        ' connection string names, and the packet size as 4096. SQL Server switches to the
        ' requested database and agrees the packet size with the client.
        WriteEnvChange(w, 1, "erp", "master")
        w.Write(CByte(&HE3))
        w.Write(CShort(8))
        w.Write(New Byte() {7, 5, &H9, &H4, &HD0, 0, &H34, 0})
        Dim program As String = "SqlServer stand-in"
        w.Write(CByte(&HAD))
        w.Write(CShort(1 + 4 + 1 + 2 * program.Length + 4))
        w.Write(New Byte() {1, &H74, 0, 0, &H4})
        WriteBVarchar(w, program)
        w.Write(New Byte() {1, 0, 0, 0})
        WriteEnvChange(w, 4, "4096", "4096")
        WriteDone(w, 0, 0)
    End Sub

    Private Sub WriteEnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CShort(1 + 1 + 2 * newValue.Length + 1 + 2 * oldValue.Length))
        w.Write(type)
        WriteBVarchar(w, newValue)
        WriteBVarchar(w, oldValue)
    End Sub

    Private Sub WriteBVarchar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal status As Short, ByVal rowCount As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CShort(0))
        w.Write(rowCount)
    End Sub

    Private Sub WriteError(ByVal w As BinaryWriter, ByVal message As String)
        Dim server As String = "stand-in"
        w.Write(CByte(&HAA))
        w.Write(CShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 4))
        ' Every error goes out as number 50000, state 1, severity 16, whatever failed, so
        ' SqlException.Number is 50000 here. SQL Server sends the number and severity of the
        ' actual error.
        w.Write(50000)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        WriteBVarchar(w, server)
        WriteBVarchar(w, "")
        w.Write(0)
        WriteDone(w, 2, 0)
    End Sub

    ' ---- Requests ----

    Private Sub RunBatch(ByVal payload As Byte(), ByVal w As BinaryWriter)
        Dim headers As Integer = BitConverter.ToInt32(payload, 0)
        Execute(Encoding.Unicode.GetString(payload, headers, payload.Length - headers), New List(Of SqliteParameter), w)
    End Sub

    ''' <summary>sp_executesql: the statement, its declarations, then the named values.</summary>
    Private Sub RunRpc(ByVal payload As Byte(), ByVal w As BinaryWriter)
        Dim pos As Integer = BitConverter.ToInt32(payload, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(payload, pos)
        pos += 2
        Dim procName As String
        If nameLength = &HFFFF Then
            procName = If(BitConverter.ToUInt16(payload, pos) = 10, "sp_executesql", "#" & BitConverter.ToUInt16(payload, pos))
            pos += 2
        Else
            procName = Encoding.Unicode.GetString(payload, pos, 2 * nameLength)
            pos += 2 * nameLength
        End If
        If Not procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            WriteError(w, "Could not find stored procedure '" & procName & "'.")
            Return
        End If
        pos += 2 ' option flags
        Dim values As New List(Of SqliteParameter)
        Dim statement As String = Nothing
        Dim index As Integer = 0
        While pos < payload.Length
            Dim name As String = Encoding.Unicode.GetString(payload, pos + 1, 2 * payload(pos))
            pos += 1 + 2 * payload(pos) + 1 ' name and status
            Dim type As Byte = payload(pos)
            pos += 1
            Dim value As Object
            Select Case type
                Case &HE7
                    pos += 2 + 5 ' max length, collation
                    Dim length As Integer = BitConverter.ToUInt16(payload, pos)
                    pos += 2
                    If length = &HFFFF Then
                        value = DBNull.Value
                    Else
                        value = Encoding.Unicode.GetString(payload, pos, length)
                        pos += length
                    End If
                Case &H26
                    Dim length As Integer = payload(pos + 1)
                    pos += 2
                    Select Case length
                        Case 0 : value = DBNull.Value
                        Case 1 : value = CLng(payload(pos))
                        Case 2 : value = CLng(BitConverter.ToInt16(payload, pos))
                        Case 4 : value = CLng(BitConverter.ToInt32(payload, pos))
                        Case Else : value = BitConverter.ToInt64(payload, pos)
                    End Select
                    pos += length
                Case Else
                    WriteError(w, "Parameter type 0x" & Hex(type) & " is not supported.")
                    Return
            End Select
            ' The second value, the declarations, is skipped, so each value keeps the type it was
            ' sent with. SQL Server converts each value to its declared type.
            If index = 0 Then
                statement = CStr(value)
            ElseIf index > 1 Then
                values.Add(New SqliteParameter(name, value))
            End If
            index += 1
        End While
        Execute(statement, values, w)
    End Sub

    Private Sub Execute(ByVal sql As String, ByVal values As List(Of SqliteParameter), ByVal w As BinaryWriter)
        Dim names As New List(Of String)
        Dim declared As New List(Of Type)
        Dim rows As New List(Of Object())
        Dim affected As Integer
        Try
            SyncLock dbLock
                Using cmd As New SqliteCommand(Rewrite(sql), db)
                    For Each value As SqliteParameter In values
                        cmd.Parameters.Add(value)
                    Next
                    ' Only the reader's first result set is answered. SQL Server returns one for
                    ' each statement that yields rows.
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To reader.FieldCount - 1
                            names.Add(reader.GetName(i))
                            declared.Add(reader.GetFieldType(i))
                        Next
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            rows.Add(row)
                        End While
                        affected = reader.RecordsAffected
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            WriteError(w, ex.Message)
            Return
        End Try
        If names.Count = 0 Then
            WriteDone(w, &H10, Math.Max(affected, 0))
            Return
        End If
        WriteResult(w, names, declared, rows)
    End Sub

    ' ---- Answers ----

    Private Enum ColumnKind
        NVarChar
        BigInt
        Float
        DateTime
    End Enum

    ''' <summary>A column's TDS type follows its values (SQLite may mix integers and reals in one
    ''' column), or its declared type where every value is null.</summary>
    Private Function KindOf(ByVal rows As List(Of Object()), ByVal column As Integer, ByVal declared As Type) As ColumnKind
        Dim types As List(Of Type) = rows.Select(Function(r) r(column)).Where(Function(v) Not IsDBNull(v) AndAlso v IsNot Nothing).Select(Function(v) v.GetType()).Distinct().ToList()
        If types.Count = 0 AndAlso declared IsNot Nothing Then types.Add(declared)
        If types.Count = 0 OrElse types.Contains(GetType(String)) OrElse types.Contains(GetType(Byte())) Then Return ColumnKind.NVarChar
        If types.All(Function(t) t Is GetType(Date)) Then Return ColumnKind.DateTime
        If types.Contains(GetType(Date)) Then Return ColumnKind.NVarChar
        If types.Any(Function(t) t Is GetType(Double) OrElse t Is GetType(Single) OrElse t Is GetType(Decimal)) Then Return ColumnKind.Float
        Return ColumnKind.BigInt
    End Function

    Private Sub WriteResult(ByVal w As BinaryWriter, ByVal names As List(Of String), ByVal declared As List(Of Type), ByVal rows As List(Of Object()))
        Dim kinds As New List(Of ColumnKind)
        w.Write(CByte(&H81))
        w.Write(CShort(names.Count))
        For i As Integer = 0 To names.Count - 1
            ' Types come from the values, not the table, and only nvarchar, bigint, float and
            ' datetime are ever sent. So an int column reaches SqlClient as Int64 and a decimal
            ' one as Double, where SQL Server reports each column's declared type.
            Dim kind As ColumnKind = KindOf(rows, i, declared(i))
            kinds.Add(kind)
            w.Write(0)
            w.Write(CShort(9))
            Select Case kind
                Case ColumnKind.NVarChar
                    w.Write(CByte(&HE7))
                    w.Write(CShort(8000))
                    w.Write(New Byte() {&H9, &H4, &HD0, 0, &H34})
                Case ColumnKind.BigInt : w.Write(New Byte() {&H26, 8})
                Case ColumnKind.Float : w.Write(New Byte() {&H6D, 8})
                Case ColumnKind.DateTime : w.Write(New Byte() {&H6F, 8})
            End Select
            WriteBVarchar(w, names(i))
        Next
        For Each row As Object() In rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To names.Count - 1
                Dim value As Object = row(i)
                Dim isNull As Boolean = value Is Nothing OrElse IsDBNull(value)
                Select Case kinds(i)
                    Case ColumnKind.NVarChar
                        If isNull Then
                            w.Write(&HFFFFUS)
                        Else
                            Dim text As Byte() = Encoding.Unicode.GetBytes(If(TypeOf value Is Byte(), Encoding.UTF8.GetString(CType(value, Byte())), Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
                            w.Write(CUShort(text.Length))
                            w.Write(text)
                        End If
                    Case Else
                        If isNull Then
                            w.Write(CByte(0))
                        Else
                            w.Write(CByte(8))
                            Select Case kinds(i)
                                Case ColumnKind.BigInt : w.Write(Convert.ToInt64(value))
                                Case ColumnKind.Float : w.Write(Convert.ToDouble(value))
                                Case ColumnKind.DateTime
                                    Dim d As Date = CDate(value)
                                    w.Write((d.Date - New Date(1900, 1, 1)).Days)
                                    w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 300 / 1000)))
                            End Select
                        End If
                End Select
            Next
        Next
        WriteDone(w, &H10, rows.Count)
    End Sub
End Module
