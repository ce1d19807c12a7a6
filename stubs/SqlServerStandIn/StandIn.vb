'A stand-in for SQL Server, for this machine only, since none can be had here. It listens on
'127.0.0.1, speaks the part of SQL Server's wire protocol (TDS 7.4) that Mono's SqlClient uses in
'the Cottages programs, and does the SQL work in a SQLite database file through Mono.Data.Sqlite.
'A new database file gets the schema Cottages.sql. Any SQL login is accepted; no encryption.
'Usage: mono SqlServerStandIn.exe [port, 1433] [database file, Cottages.db]
Option Strict Off
Option Explicit On

Public Module StandIn
    Private db As SqliteConnection
    Private ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        Dim file As String = If(args.Length > 1, args(1), "Cottages.db")
        Dim isNew As Boolean = Not System.IO.File.Exists(file)
        db = New SqliteConnection("Data Source=" & file)
        db.Open()
        If isNew Then
            Using schema As New StreamReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Cottages.sql"))
                Dim cmd As New SqliteCommand(schema.ReadToEnd(), db)
                cmd.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & port & ", database " & file)
        Do
            Dim t As New Thread(AddressOf Serve)
            t.IsBackground = True
            t.Start(listener.AcceptTcpClient())
        Loop
    End Sub

    'One client connection: read each request message, answer it.
    Private Sub Serve(ByVal state As Object)
        Dim client As TcpClient = state
        Dim s As NetworkStream = client.GetStream()
        Try
            Do
                Dim type As Integer
                Dim msg() As Byte = ReadMessage(s, type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 'PRELOGIN: no encryption
                        Send(s, New Byte() {0, 0, &H1A, 0, 6, 1, 0, &H20, 0, 1, 2, 0, &H21, 0, 1, 3, 0, &H22, 0, 0, 4, 0, &H22, 0, 1, &HFF, &HB, 0, &HC, &H38, 0, 0, 2, 0, 0})
                    Case &H10 'LOGIN7: any login
                        Send(s, LoginReply())
                    Case &H1 'SQL batch
                        Dim start As Integer = BitConverter.ToInt32(msg, 0)
                        Send(s, Run(Encoding.Unicode.GetString(msg, start, msg.Length - start), New Hashtable, False))
                    Case &H3 'RPC: sp_executesql
                        Send(s, Rpc(msg))
                End Select
            Loop
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub

    'A message's packets joined, without their headers; Nothing when the client has gone.
    Private Function ReadMessage(ByVal s As Stream, ByRef type As Integer) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFull(s, header) Then Return Nothing
            type = header(0)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFull(s, data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Function ReadFull(ByVal s As Stream, ByVal buffer() As Byte) As Boolean
        Dim got As Integer = 0
        While got < buffer.Length
            Dim n As Integer = s.Read(buffer, got, buffer.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    'A reply (type 04) in packets of at most 4096 bytes, the last one marked end of message.
    Private Sub Send(ByVal s As Stream, ByVal reply() As Byte)
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n As Integer = Math.Min(4088, reply.Length - pos)
            Dim last As Boolean = pos + n = reply.Length
            ' Packets are always cut at 4096 bytes, whatever packet size the client asked for at
            ' login, whereas SQL Server adopts the negotiated size and reports it in an ENVCHANGE
            ' token.
            s.Write(New Byte() {4, If(last, 1, 0), (n + 8) \ 256, (n + 8) Mod 256, 0, 0, id Mod 256, 0}, 0, 8)
            s.Write(reply, pos, n)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Function LoginReply() As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        w.Write(CByte(&HE3)) 'ENVCHANGE database
        w.Write(CShort(3 + 2 * "Cottages".Length))
        w.Write(CByte(1))
        BVarChar(w, "Cottages")
        w.Write(CByte(0))
        w.Write(New Byte() {&HE3, 8, 0, 7, 5}) 'ENVCHANGE SQL collation
        w.Write(Collation)
        w.Write(CByte(0))
        w.Write(CByte(&HAD)) 'LOGINACK, TDS 7.4
        w.Write(CShort(10 + 2 * "SqlServerStandIn".Length))
        w.Write(New Byte() {1, &H74, 0, 0, 4})
        BVarChar(w, "SqlServerStandIn")
        w.Write(New Byte() {1, 0, 0, 0})
        Done(w, &HFD, 0, 0, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    'sp_executesql: the statement, the declarations, then the named VarChar/NVarChar values.
    Private Function Rpc(ByVal msg() As Byte) As Byte()
        ' The procedure name or id is never read, so any RPC is run as sp_executesql; SQL Server
        ' runs the procedure that the request names.
        Dim pos As Integer = BitConverter.ToInt32(msg, 0) + 4 + 2
        Dim values As New ArrayList
        Dim pars As New Hashtable
        While pos < msg.Length
            Dim name As String = Encoding.Unicode.GetString(msg, pos + 1, 2 * msg(pos))
            pos += 1 + 2 * msg(pos) + 1
            Dim type As Byte = msg(pos)
            pos += 1 + 2 + 5
            Dim length As Integer = BitConverter.ToUInt16(msg, pos)
            pos += 2
            Dim value As Object = DBNull.Value
            If length <> &HFFFF Then
                ' VarChar values are always decoded as code page 1252, and the collation sent with
                ' each parameter is skipped, whereas SQL Server picks the code page from that
                ' collation.
                value = If(type = &HE7, Encoding.Unicode, Encoding.GetEncoding(1252)).GetString(msg, pos, length)
                pos += length
            End If
            If name = "" Then values.Add(value) Else pars(name) = value
        End While
        Return Run(values(0), pars, True)
    End Function

    'Runs each statement of the text in turn: a SELECT's rows with its column names, or the count
    'of rows that an INSERT, UPDATE or DELETE affected; a SQLite error ends it as an SQL error.
    Private Function Run(ByVal sql As String, ByVal pars As Hashtable, ByVal rpc As Boolean) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Dim statements As ArrayList = SplitStatements(sql)
        Dim failed As Boolean = False
        Dim doneToken As Integer = If(rpc, &HFF, &HFD) 'DONEINPROC inside an RPC, else DONE
        SyncLock db
            For i As Integer = 0 To statements.Count - 1
                Dim more As Integer = If(rpc Or i < statements.Count - 1, 1, 0)
                Dim cmd As New SqliteCommand(statements(i), db)
                For Each name As String In pars.Keys
                    cmd.Parameters.Add(New SqliteParameter(name, pars(name)))
                Next
                Try
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        If r.FieldCount > 0 Then
                            WriteRows(w, r, doneToken, more)
                        Else
                            Dim curcmd As Integer = Array.IndexOf(New String() {"INSERT", "DELETE", "UPDATE"}, statements(i).Split(" "c)(0).ToUpperInvariant())
                            Done(w, doneToken, &H10 Or more, If(curcmd < 0, 0, &HC3 + curcmd), r.RecordsAffected)
                        End If
                    End Using
                Catch ex As SqliteException
                    WriteError(w, ex.Message)
                    Done(w, doneToken, 2 Or If(rpc, 1, 0), 0, 0)
                    failed = True
                    Exit For
                End Try
            Next
        End SyncLock
        If rpc Then
            ' The return status is always 0 here, even after a failed statement.
            w.Write(New Byte() {&H79, 0, 0, 0, 0}) 'RETURNSTATUS
            Done(w, &HFE, If(failed, 2, 0), 0, 0)
        End If
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Sub WriteRows(ByVal w As BinaryWriter, ByVal r As SqliteDataReader, ByVal doneToken As Integer, ByVal more As Integer)
        w.Write(CByte(&H81)) 'COLMETADATA: every column NVARCHAR(4000), nullable
        w.Write(CShort(r.FieldCount))
        For c As Integer = 0 To r.FieldCount - 1
            w.Write(0)
            w.Write(CShort(1))
            w.Write(CByte(&HE7))
            w.Write(CShort(8000))
            w.Write(Collation)
            BVarChar(w, r.GetName(c))
        Next
        Dim rows As Long = 0
        While r.Read()
            w.Write(CByte(&HD1))
            For c As Integer = 0 To r.FieldCount - 1
                If r.IsDBNull(c) Then
                    w.Write(CShort(-1))
                Else
                    Dim bytes() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(r.GetValue(c), Globalization.CultureInfo.InvariantCulture))
                    w.Write(CShort(bytes.Length))
                    w.Write(bytes)
                End If
            Next
            rows += 1
        End While
        Done(w, doneToken, &H10 Or more, &HC1, rows)
    End Sub

    'The text cut at each semicolon outside quotes and brackets.
    Private Function SplitStatements(ByVal sql As String) As ArrayList
        Dim result As New ArrayList
        Dim closer As Char = Nothing
        Dim start As Integer = 0
        For i As Integer = 0 To sql.Length
            If i = sql.Length OrElse (closer = Nothing And sql(i) = ";"c) Then
                Dim statement As String = sql.Substring(start, i - start).Trim()
                If statement <> "" Then result.Add(statement)
                start = i + 1
            ElseIf closer <> Nothing Then
                If sql(i) = closer Then closer = Nothing
            ElseIf sql(i) = "'"c Or sql(i) = "["c Then
                closer = If(sql(i) = "'"c, "'"c, "]"c)
            End If
        Next
        Return result
    End Function

    'ERROR: number 50000, state 1, class 16.
    Private Sub WriteError(ByVal w As BinaryWriter, ByVal message As String)
        w.Write(CByte(&HAA))
        w.Write(CShort(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * "SqlServerStandIn".Length + 1 + 4))
        w.Write(50000)
        w.Write(New Byte() {1, 16})
        w.Write(CShort(message.Length))
        w.Write(Encoding.Unicode.GetBytes(message))
        BVarChar(w, "SqlServerStandIn")
        w.Write(CByte(0))
        w.Write(1)
    End Sub

    Private Sub BVarChar(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub Done(ByVal w As BinaryWriter, ByVal token As Integer, ByVal status As Integer, ByVal curcmd As Integer, ByVal count As Long)
        w.Write(CByte(token))
        w.Write(CShort(status))
        w.Write(CShort(curcmd))
        w.Write(count)
    End Sub
End Module
