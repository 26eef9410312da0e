' Part of the stand-in for Microsoft SQL Server: one client connection speaking TDS 7.4
' (prelogin, login, SQL batch, RPC sp_executesql, transaction manager, attention), with its
' own SQLite connection.
Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports Microsoft.Data.Sqlite

Class Session
    Implements IDisposable
    ReadOnly net As Stream, db As New SqliteConnection(ConnStr)
    Dim inTx As Boolean, txId As Long
    Shared ReadOnly Base As New DateTime(1900, 1, 1)
    Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Shared ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"}

    Sub New(s As Stream)
        net = s
        db.Open()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    Sub Run()
        Do
            Dim type As Byte, status As Byte
            Dim msg = ReadMessage(type, status)
            If msg Is Nothing Then Return
            ' Either reset flag only rolls back an open transaction here, while SQL Server also
            ' resets the session's other state, and with the skip-transaction flag it keeps the
            ' transaction open.
            If (status And &H18) <> 0 AndAlso inTx Then
                inTx = False
                Try
                    Exec("ROLLBACK")
                Catch ex As SqliteException
                End Try
            End If
            Dim o As New BinaryWriter(New MemoryStream())
            Select Case type
                Case &H12 : Prelogin(o)
                Case &H10 : LoginAck(o)
                Case 1 : Batch(o, Encoding.Unicode.GetString(msg, BitConverter.ToInt32(msg, 0), msg.Length - BitConverter.ToInt32(msg, 0)), Nothing)
                Case 3 : Rpc(o, msg)
                Case 14 : TransMgr(o, msg)
                ' An attention gets a done token flagged as acknowledged, but nothing is
                ' cancelled, since each request has already been answered in full before the next
                ' message is read.
                Case 6 : Done(o, &H20, 0, 0)
                Case Else : Failure(o, 50000, "unsupported packet type " & type)
            End Select
            Send(CType(o.BaseStream, MemoryStream).ToArray())
        Loop
    End Sub

    Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim all As New MemoryStream, h(7) As Byte, first = True
        Do
            If Not Fill(h) Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body(h(2) * 256 + h(3) - 9) As Byte
            If Not Fill(body) Then Return Nothing
            all.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return all.ToArray()
        Loop
    End Function

    Function Fill(b As Byte()) As Boolean
        Dim got = 0
        While got < b.Length
            Dim k = net.Read(b, got, b.Length - got)
            If k <= 0 Then Return False
            got += k
        End While
        Return True
    End Function

    ' One reply, cut into 4096-byte packets, sent in one write.
    Sub Send(data As Byte())
        Dim o As New MemoryStream, pos = 0, id = 1
        Do
            Dim len = Math.Min(4088, data.Length - pos)
            Dim last = pos + len >= data.Length
            o.Write({4, If(last, 1, 0), CByte((len + 8) >> 8), CByte((len + 8) And 255), 0, 0, CByte(id And 255), 0}, 0, 8)
            o.Write(data, pos, len)
            pos += len : id += 1
            If last Then Exit Do
        Loop
        Dim b = o.ToArray()
        net.Write(b, 0, b.Length)
    End Sub

    Sub Prelogin(o As BinaryWriter)
        ' VERSION, ENCRYPTION = 2 (not supported), INSTOPT, MARS, terminator
        o.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    ''' <summary>
    ''' Every login is accepted without checking the user name or password, unlike SQL Server, which
    ''' rejects a bad login with an error.
    ''' </summary>
    Sub LoginAck(o As BinaryWriter)
        Const prog = "SQL Server stand-in"
        o.Write(CByte(&HAD)) : o.Write(CUShort(1 + 4 + 1 + prog.Length * 2 + 4))
        o.Write(New Byte() {1, &H74, 0, 0, 4})
        BVar(o, prog)
        o.Write(New Byte() {15, 0, 0, 0})
        ' ENVCHANGE 7: the default collation, which the client needs to send string parameters
        o.Write(New Byte() {&HE3, 8, 0, 7, 5}) : o.Write(Collation) : o.Write(CByte(0))
        Done(o, 0, 0, 0)
    End Sub

    Sub TransMgr(o As BinaryWriter, msg As Byte())
        Dim req = BitConverter.ToUInt16(msg, BitConverter.ToInt32(msg, 0))
        Dim envType As Byte
        Try
            Select Case req
                Case 5 : Exec("BEGIN") : inTx = True : txId += 1 : envType = 8
                Case 7 : Exec("COMMIT") : inTx = False : envType = 9
                Case 8 : Exec("ROLLBACK") : inTx = False : envType = 10
                Case Else : Failure(o, 50000, "unsupported transaction request " & req) : Return
            End Select
        Catch ex As SqliteException
            Failure(o, 50000, ex.Message) : Return
        End Try
        Dim tid = BitConverter.GetBytes(txId)
        o.Write(CByte(&HE3)) : o.Write(CUShort(1 + 1 + 8 + 1))
        o.Write(envType)
        If envType = 8 Then o.Write(CByte(8)) : o.Write(tid) : o.Write(CByte(0)) Else o.Write(CByte(0)) : o.Write(CByte(8)) : o.Write(tid)
        Done(o, 0, 0, 0)
    End Sub

    Sub Exec(sql As String)
        Using c = db.CreateCommand()
            c.CommandText = sql
            c.ExecuteNonQuery()
        End Using
    End Sub

    ' RPC: sp_executesql (proc id 10) with the statement, the declarations, then the values.
    Sub Rpc(o As BinaryWriter, m As Byte())
        Dim p = BitConverter.ToInt32(m, 0)
        Dim nameLen = BitConverter.ToUInt16(m, p) : p += 2
        Dim proc As String
        If nameLen = &HFFFF Then
            proc = BitConverter.ToUInt16(m, p).ToString() : p += 2
        Else
            proc = Encoding.Unicode.GetString(m, p, nameLen * 2).ToLowerInvariant() : p += nameLen * 2
        End If
        p += 2
        ' Only sp_executesql can be called, and any other procedure gets error 2812, as SQL Server
        ' gives for a procedure that does not exist.
        If proc <> "10" AndAlso proc <> "sp_executesql" Then Failure(o, 2812, "Could not find stored procedure '" & proc & "'.") : Return
        Dim vals As New List(Of KeyValuePair(Of String, Object))
        While p < m.Length
            Dim nl = m(p)
            Dim name = Encoding.Unicode.GetString(m, p + 1, nl * 2)
            p += 1 + nl * 2 + 1
            vals.Add(New KeyValuePair(Of String, Object)(name, ReadValue(m, p)))
        End While
        If vals.Count = 0 Then Failure(o, 50000, "no statement") : Return
        ' The second value, the parameter declarations, is skipped, so parameters keep the types
        ' sent on the wire rather than the declared ones.
        Batch(o, CStr(vals(0).Value), vals.Skip(2).ToList())
    End Sub

    Function ReadValue(m As Byte(), ByRef p As Integer) As Object
        Dim t = m(p) : p += 1
        Select Case t
            Case &H26, &H68, &H6D, &H6F, &H6E
                Dim l = m(p + 1) : p += 2
                Dim at = p : p += l
                If l = 0 Then Return DBNull.Value
                Select Case t
                    Case &H26 : Return If(l = 1, CLng(m(at)), If(l = 2, CLng(BitConverter.ToInt16(m, at)), If(l = 4, CLng(BitConverter.ToInt32(m, at)), BitConverter.ToInt64(m, at))))
                    Case &H68 : Return If(m(at) <> 0, 1L, 0L)
                    Case &H6D : Return If(l = 4, CDbl(BitConverter.ToSingle(m, at)), BitConverter.ToDouble(m, at))
                    Case &H6E : Return If(l = 4, BitConverter.ToInt32(m, at) / 10000.0, ((CLng(BitConverter.ToInt32(m, at)) << 32) Or BitConverter.ToUInt32(m, at + 4)) / 10000.0)
                    Case Else
                        Dim d = If(l = 4, Base.AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2)),
                                   Base.AddDays(BitConverter.ToInt32(m, at)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(m, at + 4) * 10 / 3.0)))
                        Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
                End Select
            Case &H6A, &H6C
                Dim scale = m(p + 2), l = m(p + 3) : p += 4
                Dim at = p : p += l
                If l = 0 Then Return DBNull.Value
                Dim mag = New BigInteger(m.Skip(at + 1).Take(l - 1).Concat(New Byte() {0}).ToArray())
                Return If(m(at) = 0, -1, 1) * CDbl(mag) / Math.Pow(10, scale)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = BitConverter.ToUInt16(m, p) : p += 2
                If t <> &HA5 AndAlso t <> &HAD Then p += 5
                Dim b As Byte()
                If max = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(m, p) : p += 8
                    If total = UInt64.MaxValue Then Return DBNull.Value
                    Dim acc As New MemoryStream
                    Do
                        Dim cl = BitConverter.ToInt32(m, p) : p += 4
                        If cl = 0 Then Exit Do
                        acc.Write(m, p, cl) : p += cl
                    Loop
                    b = acc.ToArray()
                Else
                    Dim l = BitConverter.ToUInt16(m, p) : p += 2
                    If l = &HFFFF Then Return DBNull.Value
                    b = m.Skip(p).Take(l).ToArray() : p += l
                End If
                Return Decode(t, b)
            Case &H63, &H23
                p += 4 + 5
                Dim l = BitConverter.ToInt32(m, p) : p += 4
                If l < 0 Then Return DBNull.Value
                p += l
                Return Decode(t, m.Skip(p - l).Take(l).ToArray())
        End Select
        Throw New NotSupportedException("parameter type 0x" & t.ToString("X2"))
    End Function

    Shared Function Decode(t As Byte, b As Byte()) As Object
        If t = &HA5 OrElse t = &HAD Then Return b
        Return If(t = &HE7 OrElse t = &HEF OrElse t = &H63, Encoding.Unicode.GetString(b), Encoding.Latin1.GetString(b))
    End Function

    Sub Batch(o As BinaryWriter, sql As String, pars As List(Of KeyValuePair(Of String, Object)))
        Dim stmts As List(Of String)
        Try
            stmts = Tsql.Translate(sql)
        Catch ex As Exception
            Failure(o, 102, "Incorrect syntax: " & ex.Message) : Return
        End Try
        If stmts.Count = 0 Then Done(o, 0, 0, 0)
        For k = 0 To stmts.Count - 1
            Dim more As UShort = If(k < stmts.Count - 1, 1US, 0US)
            Try
                Using c = db.CreateCommand()
                    c.CommandText = stmts(k)
                    If pars IsNot Nothing Then
                        For Each kv In pars
                            ' A parameter is bound only when its name occurs in the statement
                            ' text, compared without case, so @id is also bound to a statement
                            ' that names only @idx.
                            If stmts(k).IndexOf(kv.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then c.Parameters.AddWithValue(kv.Key, kv.Value)
                        Next
                    End If
                    Dim verb = stmts(k).TrimStart("("c, " "c, vbCr(0), vbLf(0), vbTab(0)).Split(" "c, vbCr(0), vbLf(0), vbTab(0), "("c)(0).ToUpperInvariant()
                    If verb = "SELECT" OrElse verb = "WITH" OrElse verb = "VALUES" OrElse verb = "PRAGMA" Then
                        Dim count = Rows(o, c)
                        Done(o, &H10US Or more, &HC1, count)
                    Else
                        Dim n = c.ExecuteNonQuery()
                        Dim cmd = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, verb)
                        If cmd >= 0 Then Done(o, &H10US Or more, CUShort(&HC3 + cmd), n) Else Done(o, more, 0, 0)
                    End If
                End Using
            Catch ex As Exception
                Dim msg = If(TypeOf ex Is SqliteException, CType(ex, SqliteException).Message, ex.Message)
                ' SQLite's missing-table and missing-column messages become SQL Server's errors
                ' 208 and 207, every other failure becomes 50000, and the rest of the batch is not
                ' run.
                Failure(o, If(msg.Contains("no such table"), 208, If(msg.Contains("no such column"), 207, 50000)), msg)
                Return
            End Try
        Next
    End Sub

    ' COLMETADATA and ROW tokens of one result set, typed from the declared column types.
    Function Rows(o As BinaryWriter, c As SqliteCommand) As Integer
        Dim data As New List(Of Object()), names As String(), decl As String()
        Using r = c.ExecuteReader()
            Dim nc = r.FieldCount
            names = Enumerable.Range(0, nc).Select(Function(i) r.GetName(i)).ToArray()
            decl = New String(nc - 1) {}
            For i = 0 To nc - 1
                Try
                    decl(i) = r.GetDataTypeName(i).ToUpperInvariant()
                Catch
                    decl(i) = ""
                End Try
            Next
            While r.Read()
                Dim row(nc - 1) As Object
                r.GetValues(row)
                data.Add(row)
            End While
        End Using
        ' Columns declared with no type or a bare SQLite storage class are typed from their
        ' values, and date or time columns fall back to text when any value fails to parse, so a
        ' column's type can change with the data, whereas SQL Server types columns by the schema.
        Dim kinds(names.Length - 1) As Char, scales(names.Length - 1) As Byte, wide(names.Length - 1) As Boolean
        For i = 0 To names.Length - 1
            Dim col = i
            Dim d = decl(i), vs = data.Select(Function(row) row(col)).Where(Function(v) Not IsDBNull(v)).ToList()
            Dim k As Char
            If d = "" OrElse d = "INTEGER" OrElse d = "TEXT" OrElse d = "REAL" OrElse d = "BLOB" Then
                If vs.Count = 0 Then
                    k = "S"c
                ElseIf vs.All(Function(v) TypeOf v Is Long) Then
                    k = "I"c
                ElseIf vs.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
                    k = "F"c
                ElseIf vs.All(Function(v) TypeOf v Is String AndAlso ToDate(v) IsNot Nothing) Then
                    k = "T"c
                Else
                    k = "S"c
                End If
            ElseIf d.Contains("INT") Then : k = "I"c
            ElseIf d.Contains("BIT") OrElse d.Contains("BOOL") Then : k = "B"c
            ElseIf d.Contains("FLOAT") OrElse d.Contains("REAL") OrElse d.Contains("DOUBLE") Then : k = "F"c
            ElseIf d.Contains("DEC") OrElse d.Contains("NUMERIC") OrElse d.Contains("MONEY") Then
                k = "D"c : scales(i) = 2
                Dim comma = d.IndexOf(","c)
                If comma > 0 Then scales(i) = CByte(Val(d.Substring(comma + 1)))
            ElseIf d.Contains("DATE") OrElse d.Contains("TIME") Then : k = If(vs.All(Function(v) ToDate(v) IsNot Nothing), "T"c, "S"c)
            Else : k = "S"c
            End If
            If k = "I"c AndAlso vs.Any(Function(v) TypeOf v Is Long AndAlso (CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue)) Then wide(i) = True
            ' Blob values go out as Base64 text, and a text column becomes nvarchar(max) only when
            ' some value is over 4000 characters, else nvarchar(4000).
            If k = "S"c Then wide(i) = vs.Any(Function(v) Str(v).Length > 4000)
            kinds(i) = k
        Next
        o.Write(CByte(&H81)) : o.Write(CUShort(names.Length))
        For i = 0 To names.Length - 1
            o.Write(0UI) : o.Write(CUShort(1))
            Select Case kinds(i)
                Case "I"c : o.Write(New Byte() {&H26, If(wide(i), 8, 4)})
                Case "B"c : o.Write(New Byte() {&H68, 1})
                Case "F"c : o.Write(New Byte() {&H6D, 8})
                Case "D"c : o.Write(New Byte() {&H6A, 17, 38, scales(i)})
                Case "T"c : o.Write(New Byte() {&H6F, 8})
                Case Else : o.Write(CByte(&HE7)) : o.Write(If(wide(i), &HFFFFUS, 8000US)) : o.Write(Collation)
            End Select
            BVar(o, names(i))
        Next
        For Each row In data
            o.Write(CByte(&HD1))
            For i = 0 To names.Length - 1
                WriteValue(o, kinds(i), wide(i), scales(i), row(i))
            Next
        Next
        Return data.Count
    End Function

    Sub WriteValue(o As BinaryWriter, k As Char, wide As Boolean, scale As Byte, v As Object)
        Dim isNull = IsDBNull(v)
        Try
            Select Case k
                Case "I"c
                    If isNull Then o.Write(CByte(0)) : Return
                    Dim x = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                    If wide Then o.Write(CByte(8)) : o.Write(x) Else o.Write(CByte(4)) : o.Write(CInt(x))
                Case "B"c
                    If isNull Then o.Write(CByte(0)) : Return
                    o.Write(CByte(1)) : o.Write(CByte(If(Convert.ToDouble(v, CultureInfo.InvariantCulture) <> 0, 1, 0)))
                Case "F"c
                    If isNull Then o.Write(CByte(0)) : Return
                    o.Write(CByte(8)) : o.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
                Case "D"c
                    If isNull Then o.Write(CByte(0)) : Return
                    Dim d = Convert.ToDecimal(v, CultureInfo.InvariantCulture)
                    Dim mag = BigInteger.Abs(New BigInteger(Decimal.Round(d * CDec(Math.Pow(10, scale)))))
                    Dim bytes(15) As Byte
                    Dim mb = mag.ToByteArray()
                    Array.Copy(mb, bytes, Math.Min(16, mb.Length))
                    o.Write(CByte(17)) : o.Write(CByte(If(d < 0, 0, 1))) : o.Write(bytes)
                Case "T"c
                    If isNull Then o.Write(CByte(0)) : Return
                    Dim d = CDate(ToDate(v))
                    o.Write(CByte(8)) : o.Write(CInt((d.Date - Base).TotalDays))
                    o.Write(CUInt(Math.Min(25919999, Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
                Case Else
                    Dim s = If(isNull, Nothing, Str(v))
                    Dim b = If(s Is Nothing, Nothing, Encoding.Unicode.GetBytes(s))
                    If Not wide Then
                        If b Is Nothing Then o.Write(&HFFFFUS) Else o.Write(CUShort(b.Length)) : o.Write(b)
                    ElseIf b Is Nothing Then
                        o.Write(UInt64.MaxValue)
                    Else
                        o.Write(CULng(b.Length))
                        If b.Length > 0 Then o.Write(b.Length) : o.Write(b)
                        o.Write(0)
                    End If
            End Select
        Catch ex As Exception When Not isNull AndAlso (TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException)
            WriteValue(o, k, wide, scale, DBNull.Value)
        End Try
    End Sub

    Shared Function ToDate(v As Object) As Object
        If TypeOf v IsNot String Then Return Nothing
        Dim d As DateTime
        If DateTime.TryParseExact(CStr(v), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

    Shared Function Str(v As Object) As String
        If TypeOf v Is Byte() Then Return Convert.ToBase64String(CType(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Sub Failure(o As BinaryWriter, number As Integer, msg As String)
        Const server = "127.0.0.1"
        o.Write(CByte(&HAA)) : o.Write(CUShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        o.Write(number) : o.Write(CByte(1)) : o.Write(CByte(16))
        o.Write(CUShort(msg.Length)) : o.Write(Encoding.Unicode.GetBytes(msg))
        BVar(o, server) : BVar(o, "") : o.Write(1)
        Done(o, 2, 0, 0)
    End Sub

    Shared Sub Done(o As BinaryWriter, status As UShort, cmd As UShort, count As Long)
        o.Write(CByte(&HFD)) : o.Write(status) : o.Write(cmd) : o.Write(count)
    End Sub

    Shared Sub BVar(o As BinaryWriter, s As String)
        o.Write(CByte(s.Length)) : o.Write(Encoding.Unicode.GetBytes(s))
    End Sub
End Class
