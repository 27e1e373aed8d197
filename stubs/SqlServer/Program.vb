' Stand-in for SQL Server, for running and testing the converter where no SQL Server can be had.
' It speaks just enough TDS on 127.0.0.1 for Mono's System.Data.SqlClient (pre-login without
' encryption, one login, SQL batches, transactions) and hands each batch to SQLite, through
' Microsoft.Data.Sqlite, on <data>/<database>.db. It has no result sets, RPC or encryption.
'   dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --login sa --password SECRET
'       [--port 1433] [--data DATA] [--create Planning]
' --create makes <data>/<name>.db afresh from v214.sql, a v2.1.4 database, before listening.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Module Program
    Private ReadOnly Settings As New Dictionary(Of String, String) From {{"port", "1433"}, {"data", "DATA"}}

    Sub Main(args As String())
        For i = 0 To args.Length - 2 Step 2
            Settings(args(i).TrimStart("-"c)) = args(i + 1)
        Next
        If Not Settings.ContainsKey("login") OrElse Not Settings.ContainsKey("password") Then
            Console.Error.WriteLine("usage: SqlServer --login NAME --password PASSWORD [--port 1433] [--data DATA] [--create DATABASE]")
            Environment.Exit(2)
        End If
        Directory.CreateDirectory(Settings("data"))
        If Settings.ContainsKey("create") Then
            File.Delete(DatabaseFile(Settings("create")))
            Using db = Open(Settings("create"), SqliteOpenMode.ReadWriteCreate), command = db.CreateCommand()
                command.CommandText = ToSqlite(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "v214.sql")))
                command.ExecuteNonQuery()
            End Using
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(Settings("port")))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & Settings("port"))
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
        Loop
    End Sub

    Private Function DatabaseFile(name As String) As String
        Return Path.Combine(Settings("data"), name & ".db")
    End Function

    Private Function Open(name As String, mode As SqliteOpenMode) As SqliteConnection
        Dim db As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = DatabaseFile(name), .Mode = mode, .Pooling = False}.ToString())
        db.Open()
        Return db
    End Function

    ' SQLite reads SQL Server's bracketed names and types as they are; only IDENTITY keys differ.
    Private Function ToSqlite(sql As String) As String
        Return Regex.Replace(sql, "\[int\]\s+PRIMARY\s+KEY\s+IDENTITY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
    End Function

    Private Sub Serve(client As TcpClient)
        Dim db As SqliteConnection = Nothing
        Using stream = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim message = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Dim answer As New MemoryStream()
                    Dim writer As New BinaryWriter(answer)
                    Select Case type
                        Case &H12 ' PRELOGIN: VERSION and ENCRYPTION options; 2 = encryption not supported
                            writer.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 14, 0, 0, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7
                            db = Login(message, writer)
                        Case &H1 ' SQL batch
                            RunBatch(db, message, writer)
                        Case &HE ' Transaction manager request
                            Transact(db, message, writer)
                    End Select
                    Send(stream, answer.ToArray())
                    If type = &H10 AndAlso db Is Nothing Then Exit Do
                Loop
            Catch ex As IOException
            Finally
                db?.Dispose()
            End Try
        End Using
    End Sub

    ' Reads the packets of one message up to the one marked end of message; Nothing at end of stream.
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If stream.ReadAtLeast(header, 8, False) < 8 Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If stream.ReadAtLeast(body, body.Length, False) < body.Length Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Sub Send(stream As Stream, payload As Byte())
        Dim length = payload.Length + 8
        stream.Write(New Byte() {4, 1, CByte(length >> 8), CByte(length And &HFF), 0, 0, 1, 0}, 0, 8)
        stream.Write(payload, 0, payload.Length)
    End Sub

    ' Answers the login and opens its database; Nothing when the login is refused.
    Private Function Login(message As Byte(), writer As BinaryWriter) As SqliteConnection
        Dim field = Function(at As Integer) New ArraySegment(Of Byte)(message, BitConverter.ToUInt16(message, at), BitConverter.ToUInt16(message, at + 2) * 2).ToArray()
        Dim user = Encoding.Unicode.GetString(field(40))
        Dim database = Encoding.Unicode.GetString(field(68))
        ' LOGIN7 sends each password byte with its halves swapped, then XOR A5.
        Dim password = Encoding.Unicode.GetString(field(44).Select(Function(b) CByte((((b Xor &HA5) << 4) Or ((b Xor &HA5) >> 4)) And &HFF)).ToArray())
        If user <> Settings("login") OrElse password <> Settings("password") Then
            ErrorToken(writer, 18456, 14, "Login failed for user '" & user & "'.")
            Return Nothing
        End If
        If Not File.Exists(DatabaseFile(database)) Then
            ErrorToken(writer, 4060, 11, "Cannot open database """ & database & """ requested by the login. The login failed.")
            Return Nothing
        End If
        Token(writer, &HE3, Sub(w) ' ENVCHANGE: database
                                 w.Write(CByte(1)) : BVarChar(w, database) : BVarChar(w, "master")
                             End Sub)
        Token(writer, &HAD, Sub(w) ' LOGINACK: SQL interface, TDS 7.4
                                 w.Write(New Byte() {1, &H74, 0, 0, 4}) : BVarChar(w, "SqlServer stand-in") : w.Write(New Byte() {14, 0, 0, 0})
                             End Sub)
        Done(writer, 0, 0)
        Return Open(database, SqliteOpenMode.ReadWrite)
    End Function

    Private Sub RunBatch(db As SqliteConnection, message As Byte(), writer As BinaryWriter)
        Dim headers = BitConverter.ToInt32(message, 0) ' ALL_HEADERS precede the text from TDS 7.2 on
        Using command = db.CreateCommand(), changes = db.CreateCommand()
            command.CommandText = ToSqlite(Encoding.Unicode.GetString(message, headers, message.Length - headers))
            changes.CommandText = "SELECT total_changes()"
            Try
                Dim before = CLng(changes.ExecuteScalar())
                command.ExecuteNonQuery()
                Done(writer, &H10, CLng(changes.ExecuteScalar()) - before)
            Catch ex As SqliteException
                ErrorToken(writer, ex.SqliteErrorCode, 16, ex.Message)
            End Try
        End Using
    End Sub

    ' Begins (5), commits (7) or rolls back (8) a transaction on SQLite; ENVCHANGE 8, 9 or 10 tells
    ' SqlClient of it with the transaction's descriptor as the new or the old value.
    Private Sub Transact(db As SqliteConnection, message As Byte(), writer As BinaryWriter)
        Dim request = BitConverter.ToUInt16(message, BitConverter.ToInt32(message, 0))
        Dim begin = request = 5
        Using command = db.CreateCommand()
            command.CommandText = If(begin, "BEGIN", If(request = 7, "COMMIT", "ROLLBACK"))
            command.ExecuteNonQuery()
        End Using
        Token(writer, &HE3, Sub(w)
                                w.Write(CByte(If(begin, 8, request + 2)))
                                w.Write(CByte(If(begin, 8, 0))) : If begin Then w.Write(1L)
                                w.Write(CByte(If(begin, 0, 8))) : If Not begin Then w.Write(1L)
                            End Sub)
        Done(writer, 0, 0)
    End Sub

    ' ERROR token, then DONE with its error bit.
    Private Sub ErrorToken(writer As BinaryWriter, number As Integer, severity As Byte, text As String)
        Token(writer, &HAA, Sub(w)
                                w.Write(number) : w.Write(CByte(1)) : w.Write(severity)
                                w.Write(CShort(text.Length)) : w.Write(Encoding.Unicode.GetBytes(text))
                                BVarChar(w, "") : BVarChar(w, "") : w.Write(1) ' server, procedure, line
                            End Sub)
        Done(writer, 2, 0)
    End Sub

    ' A token with a two-byte length.
    Private Sub Token(writer As BinaryWriter, type As Byte, body As Action(Of BinaryWriter))
        Dim buffer As New MemoryStream()
        body(New BinaryWriter(buffer))
        writer.Write(type) : writer.Write(CShort(buffer.Length)) : writer.Write(buffer.ToArray())
    End Sub

    ' B_VARCHAR: a length in characters, then UTF-16.
    Private Sub BVarChar(writer As BinaryWriter, text As String)
        writer.Write(CByte(text.Length)) : writer.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub Done(writer As BinaryWriter, status As Short, rows As Long)
        writer.Write(CByte(&HFD)) : writer.Write(status) : writer.Write(CShort(0)) : writer.Write(rows)
    End Sub
End Module
