' Part of the stand-in for the shop's SQL Server (see TdsServer.vb): no real SQL Server can be had here.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' One client connection of the SQL Server stand-in. TDS packets come plain or, once the client has
''' turned MARS on (Mono's SqlClient does so after the login), inside SMP packets (SYN, ACK, FIN,
''' DATA; one TDS conversation per session); each is answered the way it came. All sessions share the connection's one SQLite connection and so its transaction,
''' as SQL Server's do. Each request is run to its end and its whole answer sent before the next is
''' read, so a reader left open on one session never holds up a command on another.
''' </summary>
Friend Class TdsSession
    ''' <summary>
    ''' Reads TDS requests from one client, plain or wrapped in SMP when MARS is on, puts each
    ''' message back together from its packets, answers it, and writes the reply back the same way
    ''' it came. Answer picks a handler by message type: prelogin, login, SQL batch, RPC,
    ''' transaction or attention. Each handler builds its reply with the Tokens writer. SQL runs
    ''' against SQLite through TSql, whose column types decide how Row encodes each value.
    ''' </summary>
    Private Const SmpSyn As Byte = 1, SmpAck As Byte = 2, SmpFin As Byte = 4, SmpData As Byte = 8
    ''' <summary>SQL_Latin1_General_CP1_CI_AS: LCID 0x0409, case/kana/width insensitive, sort id 52.</summary>
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Base As New Date(1900, 1, 1)

    Private ReadOnly _client As TcpClient
    Private ReadOnly _net As Stream
    Private ReadOnly _db As SqliteConnection
    ''' <summary>Per SMP session (-1 without MARS): the request so far, the client's last and our next sequence number.</summary>
    Private ReadOnly _request As New Dictionary(Of Integer, MemoryStream)
    Private ReadOnly _clientSeq As New Dictionary(Of Integer, UInteger)
    Private ReadOnly _serverSeq As New Dictionary(Of Integer, UInteger)
    Private _transaction As Long

    Public Sub New(client As TcpClient, dbPath As String)
        _client = client
        _client.NoDelay = True
        _net = client.GetStream()
        _db = New SqliteConnection("Data Source=" & dbPath)
    End Sub

    Public Sub Close()
        _client.Close()
    End Sub

    Public Sub Run()
        Try
            _db.Open()
            _request(-1) = New MemoryStream
            Do
                Dim sid = -1
                Dim packet As Byte()
                Dim first = ReadExact(1)
                If first(0) = &H53 Then
                    Dim h = first.Concat(ReadExact(15)).ToArray()
                    sid = BitConverter.ToUInt16(h, 2)
                    If h(1) = SmpSyn Then _request(sid) = New MemoryStream : _serverSeq(sid) = 0
                    If h(1) = SmpFin Then _request.Remove(sid)
                    If h(1) <> SmpData Then Continue Do
                    _clientSeq(sid) = BitConverter.ToUInt32(h, 8)
                    packet = ReadExact(BitConverter.ToInt32(h, 4) - 16)
                Else
                    Dim h = first.Concat(ReadExact(7)).ToArray()
                    packet = h.Concat(ReadExact(h(2) * 256 + h(3) - 8)).ToArray()
                End If
                _request(sid).Write(packet, 8, packet.Length - 8)
                If (packet(1) And 1) = 0 Then
                    ' not the last packet of the request: open the client's send window
                    If sid >= 0 Then Send(sid, SmpAck, Nothing)
                    Continue Do
                End If
                Dim message = _request(sid).ToArray()
                _request(sid).SetLength(0)
                Send(sid, SmpData, Answer(packet(0), message))
            Loop
        Catch ex As Exception
            If Not (TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException) Then Console.Error.WriteLine(ex)
        Finally
            _db.Close()
            _client.Close()
        End Try
    End Sub

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = _net.Read(b, got, n - got)
            If k = 0 Then Throw New EndOfStreamException()
            got += k
        End While
        Return b
    End Function

    ''' <summary>Sends tokens as TDS reply packets (in SMP DATA with MARS), or an SMP control packet.</summary>
    Private Sub Send(sid As Integer, flags As Byte, tokens As Byte())
        Dim w As New BinaryWriter(New MemoryStream)
        Dim pos = 0
        Do
            Dim n = If(tokens Is Nothing, 0, Math.Min(4088, tokens.Length - pos))
            If sid >= 0 Then
                ' SMP header: id, flags, session, length, sequence number, our receive window
                w.Write(CByte(&H53)) : w.Write(flags) : w.Write(CUShort(sid)) : w.Write(CUInt(If(tokens Is Nothing, 16, 24 + n)))
                w.Write(_serverSeq(sid)) : w.Write(_clientSeq(sid) + 4UI)
                If flags = SmpData Then _serverSeq(sid) += 1UI
            End If
            If tokens Is Nothing Then Exit Do
            Dim last = pos + n = tokens.Length
            w.Write(New Byte() {4, If(last, 1, 0), CByte((8 + n) >> 8), CByte((8 + n) And &HFF), 0, 51, 1, 0})
            w.Write(tokens, pos, n)
            pos += n
        Loop Until pos = tokens.Length
        Dim buffer = DirectCast(w.BaseStream, MemoryStream)
        _net.Write(buffer.GetBuffer(), 0, CInt(buffer.Length))
    End Sub

    Private Function Answer(type As Byte, m As Byte()) As Byte()
        Dim t As New Tokens
        Try
            Select Case type
                Case &H12 : Return PreLogin(m)
                Case &H10 : Login(m, t)
                Case &H1 : Execute(Encoding.Unicode.GetString(m, Headers(m), m.Length - Headers(m)), Nothing, False, t)
                Case &H3 : Rpc(m, t)
                Case &HE : Transaction(m, t)
                ' Attention is answered with a DONE carrying the attention flag, and nothing is
                ' cancelled. SQL Server stops the running request instead, but here every request
                ' has already been answered in full before the next packet is read.
                Case &H6 : t.Done(&HFD, &H20, 0, 0)
                Case Else : Throw New NotSupportedException("TDS message type " & type)
            End Select
        Catch ex As Exception
            t.Error(Regex.Replace(ex.Message, "^SQLite error\r?\n", ""))
            t.Done(If(type = &H3, &HFE, &HFD), 2, 0, 0)
        End Try
        Return t.ToArray()
    End Function

    ''' <summary>Encryption not supported, MARS as the client asks.</summary>
    Private Function PreLogin(m As Byte()) As Byte()
        Dim i = 0, mars As Byte = 0
        While m(i) <> &HFF
            If m(i) = 4 Then mars = m(m(i + 1) * 256 + m(i + 2))
            i += 5
        End While
        ' VERSION at 21 (15.0.2000), ENCRYPTION at 27 (2: not supported), INSTOPT at 28, MARS at 29
        Return New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0, mars}
    End Function

    ''' <summary>Any user is let in; the database is the one asked for.</summary>
    Private Sub Login(m As Byte(), t As Tokens)
        Dim dbLength = BitConverter.ToUInt16(m, 70)
        ' When the login names no database, this stub picks "shop", whereas SQL Server uses the
        ' login's default database. The name is only reported back in the ENVCHANGE and never
        ' chooses which SQLite file is opened.
        Dim database = If(dbLength = 0, "shop", Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), dbLength * 2))
        t.EnvChange(1, database, "master")
        t.EnvChange(7, Collation, New Byte() {})
        t.EnvChange(4, BitConverter.ToInt32(m, 8).ToString(), "4096")
        Dim name = "SqlServer stand-in"
        t.Write(CByte(&HAD)) : t.Write(CUShort(10 + 2 * name.Length)) : t.Write(CByte(1))
        t.Write(New Byte() {m(7), m(6), m(5), m(4)})   ' the client's TDS version, high byte first
        t.BVarChar(name) : t.Write(New Byte() {15, 0, 7, &HD0})
        t.Done(&HFD, 0, 0, 0)
    End Sub

    Private Shared Function Headers(m As Byte()) As Integer
        Return BitConverter.ToInt32(m, 0)
    End Function

    ''' <summary>sp_executesql: the statement, the parameter declarations (not needed), the parameters.</summary>
    Private Sub Rpc(m As Byte(), t As Tokens)
        Dim i = Headers(m)
        Dim nameLength = BitConverter.ToUInt16(m, i)
        Dim proc = If(nameLength = &HFFFF, BitConverter.ToUInt16(m, i + 2).ToString(), Encoding.Unicode.GetString(m, i + 2, nameLength * 2))
        ' Only sp_executesql, by name or by procedure id 10, is run. SQL Server would run any
        ' stored procedure; here any other one comes back to the client as an error.
        If proc <> "10" AndAlso Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("procedure " & proc)
        i += If(nameLength = &HFFFF, 4, 2 + nameLength * 2) + 2
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While i < m.Length
            Dim name = Encoding.Unicode.GetString(m, i + 1, m(i) * 2)
            i += 2 + m(i) * 2
            values.Add(New KeyValuePair(Of String, Object)(name, Parameter(m, i)))
        End While
        Execute(CStr(values(0).Value), values.Skip(2), True, t)
    End Sub

    ''' <summary>A parameter value as AddWithValue sends it: INTN, BITN, FLTN, DATETIMN, NVARCHAR (also max), NTEXT.</summary>
    Private Shared Function Parameter(m As Byte(), ByRef i As Integer) As Object
        Dim type = m(i)
        Select Case type
            Case &H26, &H68, &H6D, &H6F
                Dim n = m(i + 2)
                Dim at = i + 3
                i = at + n
                If n = 0 Then Return DBNull.Value
                Select Case type
                    Case &H26 : Return If(n = 1, m(at), If(n = 2, BitConverter.ToInt16(m, at), If(n = 4, BitConverter.ToInt32(m, at), BitConverter.ToInt64(m, at))))
                    Case &H68 : Return m(at) <> 0
                    Case &H6D : Return If(n = 4, BitConverter.ToSingle(m, at), BitConverter.ToDouble(m, at))
                    Case Else : Return ToDate(BitConverter.ToInt32(m, at), BitConverter.ToUInt32(m, at + 4))
                End Select
            Case &HE7, &HEF
                Dim max = BitConverter.ToUInt16(m, i + 1)
                i += 8
                Dim text As New MemoryStream
                If max = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(m, i)
                    i += 8
                    If total = UInt64.MaxValue Then Return DBNull.Value
                    Do
                        Dim chunk = BitConverter.ToInt32(m, i)
                        text.Write(m, i + 4, chunk)
                        i += 4 + chunk
                        If chunk = 0 Then Exit Do
                    Loop
                Else
                    Dim n = BitConverter.ToUInt16(m, i)
                    i += 2
                    If n = &HFFFF Then Return DBNull.Value
                    text.Write(m, i, n)
                    i += n
                End If
                Return Encoding.Unicode.GetString(text.ToArray())
            Case &H63
                Dim n = BitConverter.ToInt32(m, i + 10)
                i += 14 + Math.Max(n, 0)
                Return If(n < 0, DBNull.Value, CObj(Encoding.Unicode.GetString(m, i - n, n)))
            Case Else
                Throw New NotSupportedException("parameter type " & type)
        End Select
    End Function

    Private Shared Function ToDate(days As Integer, ticks As UInteger) As Date
        Return Base.AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0))
    End Function

    ''' <summary>Transaction manager requests: begin (5), commit (7), rollback (8).</summary>
    Private Sub Transaction(m As Byte(), t As Tokens)
        Dim request = BitConverter.ToUInt16(m, Headers(m))
        Dim descriptor = BitConverter.GetBytes(_transaction)
        Select Case request
            Case 5
                Run("BEGIN")
                _transaction += 1
                t.EnvChange(8, BitConverter.GetBytes(_transaction), New Byte() {})
            Case 7, 8
                Run(If(request = 7, "COMMIT", "ROLLBACK"))
                t.EnvChange(CByte(request + 2), New Byte() {}, descriptor)
            Case Else
                Throw New NotSupportedException("transaction request " & request)
        End Select
        t.Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub Run(sql As String)
        Using cmd As New SqliteCommand(sql, _db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Runs each statement: a result set for a query, DONE (DONEINPROC in an RPC) with the count of
    ''' rows read or changed; an RPC ends with return status 0 and DONEPROC. SQLite's error ends it
    ''' as an ERROR token (in Answer).
    ''' </summary>
    Private Sub Execute(sql As String, params As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean, t As Tokens)
        Dim statements = TSql.Statements(sql)
        For n = 0 To statements.Count - 1
            Dim items As List(Of String) = Nothing
            Dim count As Long = -1
            Dim query = False
            Using cmd As New SqliteCommand(TSql.ToSqlite(statements(n), _db, items), _db)
                If params IsNot Nothing Then
                    For Each p In params
                        cmd.Parameters.AddWithValue(p.Key, If(TypeOf p.Value Is Date, CDate(p.Value).ToString("yyyy-MM-dd HH:mm:ss.FFF", CultureInfo.InvariantCulture), p.Value))
                    Next
                End If
                Using r = cmd.ExecuteReader()
                    If r.FieldCount > 0 Then
                        query = True
                        Dim rows As New List(Of Object())
                        While r.Read()
                            Dim row(r.FieldCount - 1) As Object
                            For c = 0 To row.Length - 1
                                row(c) = If(r.IsDBNull(c), DBNull.Value, r.GetValue(c))
                            Next
                            rows.Add(row)
                        End While
                        Dim cols = TSql.Columns(r, items, rows)
                        t.ColMetaData(cols, Collation)
                        For Each row In rows
                            t.Row(cols, row)
                        Next
                        count = rows.Count
                    ElseIf Regex.IsMatch(statements(n), "^\s*(insert|update|delete)\b", RegexOptions.IgnoreCase) Then
                        count = r.RecordsAffected
                    End If
                End Using
            End Using
            Dim status = If(count >= 0, &H10, 0) Or If(rpc OrElse n < statements.Count - 1, 1, 0)
            t.Done(If(rpc, &HFF, &HFD), status, If(query, &HC1, &HC3), Math.Max(count, 0))
        Next
        If rpc Then
            ' The return status is always 0, whatever the statements did, unlike a real
            ' procedure's RETURN value.
            t.Write(CByte(&H79)) : t.Write(0)
            t.Done(&HFE, 0, 0, 0)
        End If
    End Sub

    ''' <summary>Writes TDS tokens.</summary>
    Private Class Tokens
        Inherits BinaryWriter

        Public Sub New()
            MyBase.New(New MemoryStream)
        End Sub

        Public Function ToArray() As Byte()
            Return DirectCast(BaseStream, MemoryStream).ToArray()
        End Function

        Public Sub BVarChar(s As String)
            Write(CByte(s.Length)) : Write(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
            Write(CByte(&HE3)) : Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length))) : Write(type)
            BVarChar(newValue) : BVarChar(oldValue)
        End Sub

        Public Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
            Write(CByte(&HE3)) : Write(CUShort(3 + newValue.Length + oldValue.Length)) : Write(type)
            Write(CByte(newValue.Length)) : Write(newValue) : Write(CByte(oldValue.Length)) : Write(oldValue)
        End Sub

        Public Sub Done(token As Byte, status As Integer, command As Integer, count As Long)
            Write(token) : Write(CUShort(status)) : Write(CUShort(command)) : Write(count)
        End Sub

        Public Sub [Error](message As String)
            If message.Length > 4000 Then message = message.Substring(0, 4000)
            Write(CByte(&HAA)) : Write(CUShort(14 + 2 * message.Length))
            Write(50000) : Write(CByte(1)) : Write(CByte(16))
            Write(CUShort(message.Length)) : Write(Encoding.Unicode.GetBytes(message))
            BVarChar("") : BVarChar("") : Write(0)
        End Sub

        Public Sub ColMetaData(cols As TSql.Column(), collation As Byte())
            Write(CByte(&H81)) : Write(CUShort(cols.Length))
            For Each c In cols
                ' Every column is marked nullable with user type 0, and text columns always as
                ' NVARCHAR(8000), whatever the source column declares. SQL Server reports the
                ' declared nullability and length.
                Write(0UI) : Write(CUShort(1)) : Write(c.Type)
                If c.Type = &HE7 Then Write(CUShort(8000)) : Write(collation) Else Write(c.Size)
                BVarChar(c.Name)
            Next
        End Sub

        Public Sub Row(cols As TSql.Column(), values As Object())
            Write(CByte(&HD1))
            For i = 0 To cols.Length - 1
                Dim c = cols(i), v = values(i)
                If TypeOf v Is DBNull Then
                    If c.Type = &HE7 Then Write(UShort.MaxValue) Else Write(CByte(0))
                    Continue For
                End If
                If c.Type <> &HE7 Then Write(c.Size)
                Select Case c.Type
                    Case &HE7
                        Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
                        Write(CUShort(b.Length)) : Write(b)
                    Case &H26
                        Dim l = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                        Select Case c.Size
                            Case 1 : Write(CByte(l))
                            Case 2 : Write(CShort(l))
                            Case 4 : Write(CInt(l))
                            Case Else : Write(l)
                        End Select
                    Case &H68 : Write(CByte(If(Convert.ToInt64(v, CultureInfo.InvariantCulture) <> 0, 1, 0)))
                    Case &H6D : Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                    Case Else
                        Dim d = If(TypeOf v Is Date, CDate(v), Date.Parse(CStr(v), CultureInfo.InvariantCulture))
                        Write((d.Date - Base).Days) : Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                End Select
            Next
        End Sub
    End Class

End Class
