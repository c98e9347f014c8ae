' Stand-in for SQL Server, which cannot be had here. It listens on 127.0.0.1:1433 and speaks as much
' TDS 7.4 as Mono's System.Data.SqlClient uses for WriteXML and DBCore: PRELOGIN (no encryption),
' LOGIN7 (SQL logins and the SSPI data of Trusted_Connection are taken as given), SQL batches and
' sp_executesql calls. Each statement is handed to SQLite (Mono.Data.Sqlite); each database is a
' SQLite file in the data folder, made from <name>.sql in the seed folder when it is missing.
'
'   mono SqlServer.exe <seed folder> <data folder>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' Seeds each missing SQLite database from its .sql script, then accepts connections on loopback
''' port 1433 only, each served by its own background Session thread. A Session reads one TDS
''' message at a time, answers it through Tokens (Column describes the result columns, Reader
''' decodes RPC parameters) and sends the reply as packets before reading the next message.
''' </summary>
Module SqlServer
    Private m_data As String

    Sub Main(ByVal args() As String)
        m_data = Path.GetFullPath(args(1))
        Directory.CreateDirectory(m_data)
        For Each seed As String In Directory.GetFiles(args(0), "*.sql")
            Dim file As String = DatabaseFile(Path.GetFileNameWithoutExtension(seed))
            If Not IO.File.Exists(file) Then
                Using cn As New SqliteConnection("Data Source=" & file), cmd As New SqliteCommand(IO.File.ReadAllText(seed), cn)
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
            End If
        Next

        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:1433")
        Do
            Dim session As New Session(listener.AcceptTcpClient())
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>The SQLite file of a database; names are not case-sensitive, as in SQL Server.</summary>
    Friend Function DatabaseFile(ByVal name As String) As String
        Return Path.Combine(m_data, name.ToLowerInvariant() & ".db")
    End Function
End Module

''' <summary>One client connection: reads its messages and answers each with TDS tokens.</summary>
Friend Class Session
    Private Const PacketSize As Integer = 4096
    ' SQL_Latin1_General_CP1_CI_AS: LCID 1033, case and accent insensitive, sort order 52.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    ' DONE token status bits, and the statement kinds it names.
    Private Const DoneMore As Short = &H1
    Private Const DoneError As Short = &H2
    Private Const DoneCount As Short = &H10
    Private Const DoneAttention As Short = &H20
    Private Const CmdSelect As Short = &HC1
    Private Const CmdOther As Short = &HC3

    Private ReadOnly m_client As TcpClient
    Private ReadOnly m_stream As NetworkStream
    Private m_db As SqliteConnection
    ' SET FMTONLY ON: column metadata only. SET NO_BROWSETABLE ON: with the base table and key columns.
    Private m_fmtOnly As Boolean
    Private m_browse As Boolean

    Public Sub New(ByVal client As TcpClient)
        m_client = client
        m_stream = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Integer
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Dim tokens As New Tokens
                Select Case type
                    Case &H12 : PreLogin(tokens)
                    Case &H10 : Login(message, tokens)
                    Case &H1 : Batch(message, tokens)
                    Case &H3 : Rpc(message, tokens)
                    ' Attention is answered at once with a DONE carrying the attention bit. Each
                    ' message is handled in full before the next is read, so unlike SQL Server
                    ' there is never a running batch to cancel.
                    Case &H6 : tokens.Done(&HFD, DoneAttention, 0, 0)
                    Case Else
                        tokens.Failure("The stand-in does not take TDS messages of type " & type & ".")
                        tokens.Done(&HFD, DoneError, 0, 0)
                End Select
                Send(tokens.ToArray())
            Loop
        Catch ex As IOException
            ' The client went away.
        Catch ex As Exception
            ' Anything else ends this connection, not the stand-in.
            Console.Error.WriteLine(ex.ToString())
        Finally
            If m_db IsNot Nothing Then m_db.Close()
            m_client.Close()
        End Try
    End Sub

    ''' <summary>The payload of the next message, from its packets up to the last; Nothing at the end.</summary>
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            type = header(0)
            Dim body((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadFully(body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal buffer As Byte()) As Boolean
        Dim done As Integer = 0
        While done < buffer.Length
            Dim n As Integer = m_stream.Read(buffer, done, buffer.Length - done)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ''' <summary>Sends a reply as tabular-result packets of at most PacketSize bytes.</summary>
    Private Sub Send(ByVal payload As Byte())
        Dim offset As Integer = 0
        Dim number As Integer = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last As Boolean = offset + size = payload.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = CByte(If(last, 1, 0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(5) = 51
            packet(6) = CByte(number And &HFF)
            Array.Copy(payload, offset, packet, 8, size)
            m_stream.Write(packet, 0, packet.Length)
            offset += size
            number += 1
            If last Then Exit Do
        Loop
    End Sub

    ' Options VERSION, ENCRYPTION (not supported, so that nothing is wrapped in TLS), INSTOPT,
    ' THREADID and MARS, then their data.
    Private Sub PreLogin(ByVal tokens As Tokens)
        Dim data As Byte()() = {New Byte() {11, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset As Integer = data.Length * 5 + 1
        For i As Integer = 0 To data.Length - 1
            tokens.Bytes(CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(data(i).Length))
            offset += data(i).Length
        Next
        tokens.Bytes(&HFF)
        For Each item As Byte() In data
            tokens.Bytes(item)
        Next
    End Sub

    ' LOGIN7: only the database is read; it must exist.
    Private Sub Login(ByVal login As Byte(), ByVal tokens As Tokens)
        Dim database As String = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68), BitConverter.ToUInt16(login, 70) * 2)
        ' An empty database name always falls back to master, where SQL Server would use the
        ' login's default database.
        If database.Length = 0 Then database = "master"
        Dim file As String = DatabaseFile(database)
        If Not IO.File.Exists(file) Then
            tokens.Failure("Cannot open database """ & database & """ requested by the login. The login failed.", 4060)
            tokens.Done(&HFD, DoneError, 0, 0)
            Return
        End If
        m_db = New SqliteConnection("Data Source=" & file & ";Default Timeout=10")
        m_db.Open()

        tokens.EnvChange(1, UnicodeVarChar(database), UnicodeVarChar("master"))
        ' The same collation is sent for every database, while in SQL Server each database carries
        ' its own.
        tokens.EnvChange(7, ByteVarChar(Collation), ByteVarChar(New Byte() {}))
        tokens.EnvChange(4, UnicodeVarChar(CStr(PacketSize)), UnicodeVarChar(CStr(PacketSize)))
        Dim ack As New Tokens
        ack.Bytes(1, &H74, 0, 0, &H4)
        ack.Bytes(UnicodeVarChar("Microsoft SQL Server"))
        ack.Bytes(11, 0, 0, 0)
        tokens.Token(&HAD, ack.ToArray())
        tokens.Done(&HFD, 0, 0, 0)
    End Sub

    ' SQL batch: ALL_HEADERS, then the text.
    Private Sub Batch(ByVal message As Byte(), ByVal tokens As Tokens)
        Dim start As Integer = BitConverter.ToInt32(message, 0)
        Execute(Encoding.Unicode.GetString(message, start, message.Length - start), New List(Of SqliteParameter), tokens, &HFD)
        tokens.Done(&HFD, 0, 0, 0)
    End Sub

    ' RPC: ALL_HEADERS, the procedure, its option flags and parameters. Only sp_executesql
    ' (procedure 10): its statement, the parameters' declarations, then their values.
    Private Sub Rpc(ByVal message As Byte(), ByVal tokens As Tokens)
        Dim r As New Reader(message, BitConverter.ToInt32(message, 0))
        Dim nameLength As Integer = r.Word()
        Dim procedure As String = If(nameLength = &HFFFF, CStr(r.Word()), r.Text(nameLength))
        r.Word()
        If procedure <> "10" AndAlso Not procedure.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            tokens.Failure("Could not find stored procedure '" & procedure & "'.", 2812)
            tokens.Done(&HFE, DoneError, 0, 0)
            Return
        End If
        Dim statement As String = Nothing
        Dim parameters As New List(Of SqliteParameter)
        Dim index As Integer = 0
        Try
            While Not r.AtEnd
                Dim name As String = r.Text(r.Byte())
                r.Byte()
                Dim value As Object = r.Value()
                If index = 0 Then statement = CStr(value)
                If index > 1 Then parameters.Add(New SqliteParameter(name, value))
                index += 1
            End While
        Catch ex As NotSupportedException
            tokens.Failure(ex.Message)
            tokens.Done(&HFE, DoneError, 0, 0)
            Return
        End Try
        Execute(statement, parameters, tokens, &HFF)
        ' The return status is always 0, whatever the statement did.
        tokens.Token(&H79, BitConverter.GetBytes(0), False)
        tokens.Done(&HFE, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Runs each statement of a batch in SQLite and writes its results, or its error, closed by a
    ''' DONE token of the kind given (DONE or DONEINPROC). SET statements are taken as settings.
    ''' </summary>
    Private Sub Execute(ByVal sql As String, ByVal parameters As List(Of SqliteParameter), ByVal tokens As Tokens, ByVal done As Byte)
        For Each statement As String In Statements(sql)
            Dim words As String() = statement.ToUpperInvariant().Split(New Char() {" "c, vbTab(0), vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
            If words(0) = "SET" Then
                ' Any other SET statement is skipped without effect or error, where SQL Server
                ' would apply or reject it.
                If words.Length = 3 AndAlso words(1) = "FMTONLY" Then m_fmtOnly = words(2) = "ON"
                If words.Length = 3 AndAlso words(1) = "NO_BROWSETABLE" Then m_browse = words(2) = "ON"
                Continue For
            End If
            Try
                Using cmd As New SqliteCommand(statement, m_db)
                    For Each parameter As SqliteParameter In parameters
                        If statement.IndexOf(parameter.ParameterName, StringComparison.OrdinalIgnoreCase) >= 0 Then cmd.Parameters.Add(parameter.Clone())
                    Next
                    Using reader As SqliteDataReader = cmd.ExecuteReader(If(m_fmtOnly, CommandBehavior.SchemaOnly, CommandBehavior.Default))
                        If reader.FieldCount = 0 Then
                            tokens.Done(done, DoneMore Or DoneCount, CmdOther, Math.Max(reader.RecordsAffected, 0))
                        Else
                            Dim columns As Column() = Column.Describe(reader)
                            tokens.Metadata(columns, m_browse)
                            Dim count As Long = 0
                            While Not m_fmtOnly AndAlso reader.Read()
                                tokens.Row(columns, reader)
                                count += 1
                            End While
                            tokens.Done(done, DoneMore Or DoneCount, CmdSelect, count)
                        End If
                    End Using
                End Using
            Catch ex As Exception When TypeOf ex Is SqliteException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException
                tokens.Failure(ex.Message)
                tokens.Done(done, DoneMore Or DoneError, CmdOther, 0)
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The statements of a batch, split at semicolons outside quotes and brackets, and before the
    ''' SET FMTONLY and SET NO_BROWSETABLE that the client adds with no semicolon before them.
    ''' </summary>
    Private Shared Function Statements(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New StringBuilder
        Dim closing As Char = Nothing
        For Each c As Char In sql
            If closing <> Nothing Then
                If c = closing Then closing = Nothing
            ElseIf c = "'"c OrElse c = """"c Then
                closing = c
            ElseIf c = "["c Then
                closing = "]"c
            ElseIf c = ";"c Then
                current.Append(ChrW(0))
                Continue For
            End If
            current.Append(c)
        Next
        For Each piece As String In current.ToString().Split(ChrW(0))
            For Each statement As String In RegularExpressions.Regex.Split(piece, "\s(?=SET\s+(?:FMTONLY|NO_BROWSETABLE)\s)", RegularExpressions.RegexOptions.IgnoreCase)
                If statement.Trim().Length > 0 Then result.Add(statement.Trim())
            Next
        Next
        Return result
    End Function

    ''' <summary>B_VARCHAR: a length in characters, then UCS-2.</summary>
    Friend Shared Function UnicodeVarChar(ByVal text As String) As Byte()
        Dim bytes As Byte() = Encoding.Unicode.GetBytes(text)
        Return ByteVarChar(bytes, text.Length)
    End Function

    ''' <summary>B_VARBYTE: a length byte, then the bytes.</summary>
    Friend Shared Function ByteVarChar(ByVal bytes As Byte(), Optional ByVal length As Integer = -1) As Byte()
        Dim result(bytes.Length) As Byte
        result(0) = CByte(If(length < 0, bytes.Length, length))
        bytes.CopyTo(result, 1)
        Return result
    End Function

    ''' <summary>A column of a result: its SQL Server type (INTN, BITN, FLTN or NVARCHAR) from SQLite's.</summary>
    Friend Class Column
        Public Name As String
        Public TdsType As Byte
        Public Size As Integer
        Public Nullable As Boolean
        Public Identity As Boolean
        Public Key As Boolean
        Public BaseTable As String
        Public BaseColumn As String

        Public Shared Function Describe(ByVal reader As SqliteDataReader) As Column()
            Dim schema As DataTable = reader.GetSchemaTable()
            Dim columns(reader.FieldCount - 1) As Column
            For i As Integer = 0 To columns.Length - 1
                Dim row As DataRow = schema.Rows(i)
                Dim c As New Column With {.Name = reader.GetName(i), .Nullable = True.Equals(row("AllowDBNull")),
                    .Identity = True.Equals(row("IsAutoIncrement")), .Key = True.Equals(row("IsKey")),
                    .BaseTable = Convert.ToString(row("BaseTableName")), .BaseColumn = Convert.ToString(row("BaseColumnName"))}
                Dim fieldType As Type = reader.GetFieldType(i)
                If fieldType Is GetType(Boolean) Then
                    c.TdsType = &H68 : c.Size = 1
                ElseIf fieldType Is GetType(Integer) OrElse fieldType Is GetType(Short) OrElse fieldType Is GetType(Byte) Then
                    c.TdsType = &H26 : c.Size = 4
                ElseIf fieldType Is GetType(Long) Then
                    c.TdsType = &H26 : c.Size = 8
                ElseIf fieldType Is GetType(Double) OrElse fieldType Is GetType(Single) OrElse fieldType Is GetType(Decimal) Then
                    c.TdsType = &H6D : c.Size = 8
                Else
                    ' Text, with the length that the declared type gives, such as varchar(11).
                    Dim declared As String = reader.GetDataTypeName(i)
                    Dim open As Integer = declared.IndexOf("("c)
                    c.TdsType = &HE7
                    c.Size = 4000
                    If open > 0 Then Integer.TryParse(declared.Substring(open + 1).TrimEnd(")"c), c.Size)
                End If
                columns(i) = c
            Next
            Return columns
        End Function
    End Class

    ''' <summary>Builds the tokens of a reply.</summary>
    Friend Class Tokens
        Private ReadOnly m_out As New MemoryStream

        Public Sub Bytes(ByVal ParamArray bytes As Byte())
            m_out.Write(bytes, 0, bytes.Length)
        End Sub

        Public Function ToArray() As Byte()
            Return m_out.ToArray()
        End Function

        ''' <summary>A token, with its two-byte length first where the token has one.</summary>
        Public Sub Token(ByVal type As Byte, ByVal body As Byte(), Optional ByVal withLength As Boolean = True)
            Bytes(type)
            If withLength Then Bytes(BitConverter.GetBytes(CUShort(body.Length)))
            Bytes(body)
        End Sub

        Public Sub EnvChange(ByVal type As Byte, ByVal newValue As Byte(), ByVal oldValue As Byte())
            Token(&HE3, New Byte() {type}.Concat(newValue).Concat(oldValue).ToArray())
        End Sub

        ''' <summary>DONE, DONEPROC or DONEINPROC, with a row count.</summary>
        Public Sub Done(ByVal type As Byte, ByVal status As Short, ByVal command As Short, ByVal count As Long)
            Bytes(type)
            Bytes(BitConverter.GetBytes(status))
            Bytes(BitConverter.GetBytes(command))
            Bytes(BitConverter.GetBytes(count))
        End Sub

        ''' <summary>An ERROR token of severity 16, which the client raises as a SqlException.</summary>
        Public Sub Failure(ByVal message As String, Optional ByVal number As Integer = 50000)
            Dim body As New Tokens
            body.Bytes(BitConverter.GetBytes(number))
            body.Bytes(1, 16)
            body.Bytes(BitConverter.GetBytes(CUShort(message.Length)))
            body.Bytes(Encoding.Unicode.GetBytes(message))
            body.Bytes(UnicodeVarChar("SQLSTANDIN"))
            body.Bytes(0)
            body.Bytes(BitConverter.GetBytes(1))
            Token(&HAA, body.ToArray())
        End Sub

        ''' <summary>COLMETADATA, then in browse mode TABNAME and COLINFO with the key columns.</summary>
        Public Sub Metadata(ByVal columns As Column(), ByVal browse As Boolean)
            Bytes(&H81)
            Bytes(BitConverter.GetBytes(CUShort(columns.Length)))
            For Each c As Column In columns
                Bytes(0, 0, 0, 0)
                Dim flags As Short = If(c.Nullable, &H1S, 0S) Or If(c.BaseTable.Length > 0, &H8S, 0S) Or If(c.Identity, &H10S, 0S)
                Bytes(BitConverter.GetBytes(flags))
                If c.TdsType = &HE7 Then
                    Bytes(c.TdsType)
                    Bytes(BitConverter.GetBytes(CUShort(c.Size * 2)))
                    Bytes(Collation)
                ElseIf c.Nullable Then
                    Bytes(c.TdsType, CByte(c.Size))
                Else
                    ' The client reads a column that is not nullable as the fixed-length type: BIT,
                    ' INT, BIGINT or FLOAT, with no length before its values.
                    Bytes(If(c.TdsType = &H68, CByte(&H32), If(c.TdsType = &H6D, CByte(&H3E), If(c.Size = 4, CByte(&H38), CByte(&H7F)))))
                End If
                Bytes(UnicodeVarChar(c.Name))
            Next
            If Not browse Then Return

            Dim tables As List(Of String) = columns.Select(Function(c) c.BaseTable).Where(Function(t) t.Length > 0).Distinct().ToList()
            Dim names As New Tokens
            For Each table As String In tables
                names.Bytes(1)
                names.Bytes(BitConverter.GetBytes(CUShort(table.Length)))
                names.Bytes(Encoding.Unicode.GetBytes(table))
            Next
            Token(&HA4, names.ToArray())
            Dim info As New Tokens
            For i As Integer = 0 To columns.Length - 1
                Dim c As Column = columns(i)
                Dim differentName As Boolean = c.BaseColumn.Length > 0 AndAlso c.BaseColumn <> c.Name
                info.Bytes(CByte(i + 1), CByte(tables.IndexOf(c.BaseTable) + 1),
                    CByte(If(c.Key, &H8, 0) Or If(c.BaseTable.Length = 0, &H4, 0) Or If(differentName, &H20, 0)))
                If differentName Then info.Bytes(UnicodeVarChar(c.BaseColumn))
            Next
            Token(&HA5, info.ToArray())
        End Sub

        Public Sub Row(ByVal columns As Column(), ByVal reader As SqliteDataReader)
            Bytes(&HD1)
            For i As Integer = 0 To columns.Length - 1
                Dim value As Object = reader.GetValue(i)
                Dim c As Column = columns(i)
                If c.TdsType = &HE7 Then
                    If IsDBNull(value) Then
                        Bytes(&HFF, &HFF)
                    Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                        Bytes(BitConverter.GetBytes(CUShort(text.Length)))
                        Bytes(text)
                    End If
                ElseIf IsDBNull(value) Then
                    Bytes(0)
                Else
                    If c.Nullable Then Bytes(CByte(c.Size))
                    If c.TdsType = &H68 Then
                        Bytes(CByte(If(Convert.ToBoolean(value), 1, 0)))
                    ElseIf c.TdsType = &H6D Then
                        Bytes(BitConverter.GetBytes(Convert.ToDouble(value)))
                    ElseIf c.Size = 4 Then
                        Bytes(BitConverter.GetBytes(Convert.ToInt32(value)))
                    Else
                        Bytes(BitConverter.GetBytes(Convert.ToInt64(value)))
                    End If
                End If
            Next
        End Sub
    End Class

    ''' <summary>Reads an RPC request: lengths, text and typed parameter values.</summary>
    Friend Class Reader
        Private ReadOnly m_bytes As Byte()
        Private m_at As Integer

        Public Sub New(ByVal bytes As Byte(), ByVal at As Integer)
            m_bytes = bytes
            m_at = at
        End Sub

        Public ReadOnly Property AtEnd As Boolean
            Get
                Return m_at >= m_bytes.Length
            End Get
        End Property

        Public Function [Byte]() As Integer
            m_at += 1
            Return m_bytes(m_at - 1)
        End Function

        Public Function Word() As Integer
            m_at += 2
            Return BitConverter.ToUInt16(m_bytes, m_at - 2)
        End Function

        Public Function Take(ByVal count As Integer) As Byte()
            Dim result(count - 1) As Byte
            Array.Copy(m_bytes, m_at, result, 0, count)
            m_at += count
            Return result
        End Function

        Public Function Text(ByVal characters As Integer) As String
            Return Encoding.Unicode.GetString(Take(characters * 2))
        End Function

        ''' <summary>A parameter's TYPE_INFO and value: the integer, bit, float and character types.</summary>
        Public Function Value() As Object
            Dim type As Integer = [Byte]()
            Select Case type
                Case &H26, &H68, &H6D
                    [Byte]()
                    Dim bytes As Byte() = Take([Byte]())
                    If bytes.Length = 0 Then Return DBNull.Value
                    If type = &H68 Then Return bytes(0) <> 0
                    If type = &H6D Then Return If(bytes.Length = 4, CDbl(BitConverter.ToSingle(bytes, 0)), BitConverter.ToDouble(bytes, 0))
                    If bytes.Length = 8 Then Return BitConverter.ToInt64(bytes, 0)
                    Return Convert.ToInt32(If(bytes.Length = 4, BitConverter.ToInt32(bytes, 0), If(bytes.Length = 2, BitConverter.ToInt16(bytes, 0), bytes(0))))
                Case &HE7, &HA7
                    Dim encoding As Encoding = If(type = &HE7, Encoding.Unicode, Encoding.GetEncoding(1252))
                    Dim maxLength As Integer = Word()
                    Take(5)
                    If maxLength <> &HFFFF Then
                        Dim length As Integer = Word()
                        Return If(length = &HFFFF, DBNull.Value, CObj(encoding.GetString(Take(length))))
                    End If
                    ' PLP: a total length, then chunks up to one of length 0.
                    If BitConverter.ToInt64(Take(8), 0) = -1 Then Return DBNull.Value
                    Dim chunks As New MemoryStream
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
                        If chunk = 0 Then Exit Do
                        chunks.Write(Take(chunk), 0, chunk)
                    Loop
                    Return encoding.GetString(chunks.ToArray())
                Case &H63
                    Take(4)
                    Take(5)
                    Dim length As Integer = BitConverter.ToInt32(Take(4), 0)
                    Return If(length < 0, DBNull.Value, CObj(Encoding.Unicode.GetString(Take(length))))
                Case Else
                    Throw New NotSupportedException("The stand-in takes no parameters of TDS type 0x" & type.ToString("X2") & ".")
            End Select
        End Function
    End Class
End Class
