' Stands in for Microsoft SQL Server so that the site runs here: a TDS server that hands every statement to SQLite.
' One client connection: TDS 7.4 requests in, token streams out, each statement run on this connection's SQLite connection.
Class TdsSession
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private Db As SqliteConnection
    Private Out As New BinaryWriter(New MemoryStream, Encoding.Unicode)
    Private PacketSize As Integer = 4096
    Private PacketId As Byte
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, 0, &H34}

    Sub New(ByVal c As TcpClient)
        Client = c
        Net = c.GetStream()
    End Sub

    Sub Run()
        Try
            Do
                Dim type As Integer
                Dim d = ReadMessage(type)
                If d Is Nothing Then Exit Do
                Select Case type
                    Case &H12 ' PRELOGIN: version 12.0, encryption not supported, no MARS
                        Out.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 12, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case &H10 : Login(d)
                    Case &H1 ' SQL batch
                        Dim h = BitConverter.ToInt32(d, 0)
                        Execute(Encoding.Unicode.GetString(d, h, d.Length - h), New Dictionary(Of String, Object), False)
                    Case &H3 : Rpc(d)
                    ' Unlike SQL Server, nothing is cancelled here. Requests are handled one at a
                    ' time, so the earlier batch has already finished before this attention is
                    ' read; only the acknowledging DONE is sent.
                    Case &H6 : Done(&HFD, &H20, 0, 0) ' attention
                    Case &HE : Transaction(d)
                End Select
                Send()
            Loop
        Catch ex As Exception
        Finally
            Client.Close()
            If Db IsNot Nothing Then Db.Dispose()
        End Try
    End Sub

    ' A whole request: packets read until the one with the end-of-message bit.
    Function ReadMessage(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream, head(7) As Byte
        Do
            If Not ReadFull(head) Then Return Nothing
            type = head(0)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            If Not ReadFull(body) Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (head(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Function ReadFull(ByVal b As Byte()) As Boolean
        Dim n = 0
        While n < b.Length
            Dim k = Net.Read(b, n, b.Length - n)
            If k <= 0 Then Return False
            n += k
        End While
        Return True
    End Function

    ' Sends the answer written so far, split at the packet size.
    Sub Send()
        Dim d = CType(Out.BaseStream, MemoryStream).ToArray(), pos = 0
        Out = New BinaryWriter(New MemoryStream, Encoding.Unicode)
        Do
            Dim n = Math.Min(PacketSize - 8, d.Length - pos)
            Dim head As Byte() = {4, If(pos + n >= d.Length, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 51, PacketId, 0}
            PacketId = CByte((PacketId + 1) And 255)
            Net.Write(head, 0, 8)
            Net.Write(d, pos, n)
            pos += n
        Loop While pos < d.Length
    End Sub

    Sub Login(ByVal d As Byte())
        PacketSize = BitConverter.ToInt32(d, 8)
        If PacketSize < 512 Then PacketSize = 4096
        ' The user name and password in the login record are never read, so any credentials
        ' connect, unlike SQL Server, which refuses a wrong password. The database name is only
        ' echoed back, and every database is the one SQLite file.
        Dim database = Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2)
        Db = New SqliteConnection("Data Source=" & DbFile)
        Db.Open()
        EnvChange(1, If(database = "", "master", database), "master")
        Out.Write(CByte(&HE3)) : Out.Write(CUShort(8)) : Out.Write(CByte(7)) : Out.Write(CByte(5)) : Out.Write(Collation) : Out.Write(CByte(0))
        Out.Write(CByte(&HAD)) : Out.Write(CUShort(10 + 2 * 20)) : Out.Write(CByte(1)) : Out.Write(New Byte() {&H74, 0, 0, 4})
        BVarChar("Microsoft SQL Server") : Out.Write(New Byte() {12, 0, 7, &HD0})
        EnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        Done(&HFD, 0, 0, 0)
    End Sub

    ' sp_executesql: the statement, the declarations, then the parameters by name.
    Sub Rpc(ByVal d As Byte())
        Dim p = BitConverter.ToInt32(d, 0)
        Dim nameLength = BitConverter.ToUInt16(d, p)
        ' The procedure name or ID is skipped and the call is always treated as sp_executesql,
        ' unlike SQL Server, which runs the procedure named in the request.
        p += If(nameLength = &HFFFF, 4, 2 + nameLength * 2) + 2
        Dim sql As String = Nothing, prms As New Dictionary(Of String, Object), k = 0
        While p < d.Length
            Dim name = Encoding.Unicode.GetString(d, p + 1, d(p) * 2)
            p += 2 + d(p) * 2
            Dim v = ReadValue(d, p)
            If k = 0 Then sql = v Else If k > 1 Then prms(name) = v
            k += 1
        End While
        Execute(sql, prms, True)
    End Sub

    ' One parameter value with its TYPE_INFO.
    Function ReadValue(ByVal d As Byte(), ByRef p As Integer) As Object
        Dim t = d(p), n As Integer
        p += 1
        Select Case t
            Case &HE7, &HEF, &HA7, &HAF ' nvarchar, nchar, varchar, char
                Dim max = BitConverter.ToUInt16(d, p)
                p += 7
                Dim b As Byte()
                If max = &HFFFF Then
                    Dim total = BitConverter.ToInt64(d, p)
                    p += 8
                    If total = -1 Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        n = BitConverter.ToInt32(d, p)
                        ms.Write(d, p + 4, n)
                        p += 4 + n
                    Loop While n > 0
                    b = ms.ToArray()
                Else
                    n = BitConverter.ToUInt16(d, p)
                    p += 2
                    If n = &HFFFF Then Return DBNull.Value
                    b = New Byte(n - 1) {}
                    Array.Copy(d, p, b, 0, n)
                    p += n
                End If
                Return If(t = &HE7 OrElse t = &HEF, Encoding.Unicode, Encoding.UTF8).GetString(b)
            Case &H63, &H23 ' ntext, text
                p += 9
                n = BitConverter.ToInt32(d, p)
                p += 4
                If n < 0 Then Return DBNull.Value
                p += n
                Return If(t = &H63, Encoding.Unicode, Encoding.UTF8).GetString(d, p - n, n)
        End Select
        Dim scale = 0
        If t = &H6A OrElse t = &H6C OrElse t = &H2A Then scale = d(p + If(t = &H2A, 0, 2)) ' decimal, numeric, datetime2
        If t <> &H28 Then p += If(t = &H6A OrElse t = &H6C, 3, 1)
        n = d(p)
        p += 1 + n
        If n = 0 Then Return DBNull.Value
        Dim q = p - n
        Select Case t
            Case &H26 : Return If(n = 1, CInt(d(q)), If(n = 2, CInt(BitConverter.ToInt16(d, q)), If(n = 4, BitConverter.ToInt32(d, q), BitConverter.ToInt64(d, q))))
            Case &H68 : Return d(q) <> 0
            Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(d, q)), BitConverter.ToDouble(d, q))
            Case &H6E : Return If(n = 4, BitConverter.ToInt32(d, q), (CLng(BitConverter.ToInt32(d, q)) << 32) Or BitConverter.ToUInt32(d, q + 4)) / 10000D
            Case &H6F
                If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, q)).AddMinutes(BitConverter.ToUInt16(d, q + 2))
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, q)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, q + 4) / 0.3))
            Case &H6A, &H6C
                Dim m(15) As Byte
                Array.Copy(d, q + 1, m, 0, n - 1)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), d(q) = 0, CByte(scale))
            Case &H28, &H2A ' date, datetime2: time in 10^-scale seconds, then days since 0001-01-01
                Dim b(7) As Byte
                Array.Copy(d, q, b, 0, n - 3)
                Dim day(3) As Byte
                Array.Copy(d, q + n - 3, day, 0, 3)
                Return New DateTime(BitConverter.ToInt32(day, 0) * TimeSpan.TicksPerDay + BitConverter.ToInt64(b, 0) * CLng(10 ^ (7 - scale)))
        End Select
        Throw New NotSupportedException("parameter type 0x" & Hex(t))
    End Function

    ' Runs each statement of a batch: rows as COLMETADATA, ROW, DONE; others as DONE with the rows changed.
    Sub Execute(ByVal sql As String, ByVal prms As Dictionary(Of String, Object), ByVal inProc As Boolean)
        Dim doneToken = If(inProc, &HFF, &HFD)
        Try
            ' All sessions share Gate, so statements from different connections never run at the
            ' same time, unlike SQL Server, which runs them concurrently.
            SyncLock Gate
                Dim list = SqlText.Statements(SqlText.Translate(sql))
                For s = 0 To list.Count - 1
                    Dim more = If(s < list.Count - 1 OrElse inProc, 1, 0)
                    Using cmd As New SqliteCommand(list(s), Db)
                        For Each kv In prms
                            cmd.Parameters.AddWithValue(kv.Key, SqlText.ToSqlite(kv.Value))
                        Next
                        Using r = cmd.ExecuteReader()
                            If r.FieldCount = 0 Then
                                Done(doneToken, more Or If(r.RecordsAffected >= 0, &H10, 0), &HC5, Math.Max(r.RecordsAffected, 0))
                            Else
                                Done(doneToken, more Or &H10, &HC1, WriteRows(r))
                            End If
                        End Using
                    End Using
                Next
                If list.Count = 0 AndAlso Not inProc Then Done(&HFD, 0, 0, 0)
            End SyncLock
            If inProc Then
                ' The return status is always 0 and output parameters are never sent back, unlike
                ' SQL Server's sp_executesql.
                Out.Write(CByte(&H79)) : Out.Write(0)
                Done(&HFE, 0, 0, 0)
            End If
        Catch ex As Exception
            Dim msg = ex.Message.Replace(vbCrLf, " ").Replace(vbLf, " ")
            Out.Write(CByte(&HAA)) : Out.Write(CUShort(15 + 2 * msg.Length))
            ' Every failure is reported as error 50000, state 1, severity 16 with the SQLite
            ' message, unlike SQL Server, which gives each error its own number and severity.
            Out.Write(50000) : Out.Write(CByte(1)) : Out.Write(CByte(16))
            Out.Write(CUShort(msg.Length)) : Out.Write(msg.ToCharArray()) : BVarChar("") : BVarChar("") : Out.Write(1)
            Done(If(inProc, &HFE, &HFD), 2, 0, 0)
        End Try
    End Sub

    ' Buffers a result set, types its columns by their declared types (or their values), writes it; returns the row count.
    Function WriteRows(ByVal r As SqliteDataReader) As Integer
        Dim n = r.FieldCount, rows As New List(Of Object())
        While r.Read()
            Dim v(n - 1) As Object
            r.GetValues(v)
            rows.Add(v)
        End While
        Dim kinds(n - 1) As String, scales(n - 1) As Integer
        Out.Write(CByte(&H81)) : Out.Write(CUShort(n))
        For col = 0 To n - 1
            Dim i = col
            Dim decl = r.GetDataTypeName(i).ToUpperInvariant(), k = "nv"
            Dim sample = rows.Find(Function(row) Not IsDBNull(row(i)))
            If decl.StartsWith("BIGINT") Then
                k = "i8"
            ElseIf decl.Contains("INT") Then
                k = "i4"
            ElseIf decl.StartsWith("BIT") Then
                k = "bit"
            ElseIf decl.Contains("DATE") OrElse decl.Contains("TIME") Then
                k = "dt"
            ElseIf decl.Contains("MONEY") OrElse decl.StartsWith("DEC") OrElse decl.StartsWith("NUM") Then
                k = "dec"
                Dim m = Regex.Match(decl, ",\s*(\d+)")
                scales(i) = If(m.Success, Integer.Parse(m.Groups(1).Value), If(decl.Contains("MONEY"), 4, 0))
            ElseIf decl.Contains("FLOA") OrElse decl.Contains("REAL") OrElse decl.Contains("DOUB") Then
                k = "f8"
            ElseIf decl = "" AndAlso sample IsNot Nothing Then
                Dim v = sample(i)
                If TypeOf v Is Long OrElse TypeOf v Is Integer Then k = If(rows.TrueForAll(Function(row) IsDBNull(row(i)) OrElse Math.Abs(CDec(row(i))) <= Integer.MaxValue), "i4", "i8")
                If TypeOf v Is Double Then k = "f8"
            End If
            If k = "nv" AndAlso rows.Exists(Function(row) Convert.ToString(row(i)).Length > 4000) Then k = "max"
            kinds(i) = k
            Out.Write(0) : Out.Write(CUShort(1)) ' user type, flags: nullable
            Select Case k
                Case "i4" : Out.Write(New Byte() {&H26, 4})
                Case "i8" : Out.Write(New Byte() {&H26, 8})
                Case "bit" : Out.Write(New Byte() {&H68, 1})
                Case "dt" : Out.Write(New Byte() {&H6F, 8})
                Case "f8" : Out.Write(New Byte() {&H6D, 8})
                Case "dec" : Out.Write(New Byte() {&H6A, 17, 38, CByte(scales(i))})
                Case Else : Out.Write(CByte(&HE7)) : Out.Write(CUShort(If(k = "max", &HFFFF, 8000))) : Out.Write(Collation)
            End Select
            BVarChar(r.GetName(i))
        Next
        For Each row In rows
            Out.Write(CByte(&HD1))
            For i = 0 To n - 1
                Dim v = row(i), k = kinds(i)
                If IsDBNull(v) Then
                    If k = "max" Then
                        Out.Write(-1L)
                    ElseIf k = "nv" Then
                        Out.Write(CUShort(&HFFFF))
                    Else
                        Out.Write(CByte(0))
                    End If
                    Continue For
                End If
                Select Case k
                    Case "i4" : Out.Write(CByte(4)) : Out.Write(Convert.ToInt32(v))
                    Case "i8" : Out.Write(CByte(8)) : Out.Write(Convert.ToInt64(v))
                    Case "bit" : Out.Write(CByte(1)) : Out.Write(Convert.ToBoolean(v))
                    Case "f8" : Out.Write(CByte(8)) : Out.Write(Convert.ToDouble(v))
                    Case "dt"
                        Dim t = If(TypeOf v Is DateTime, CDate(v), DateTime.Parse(SqlText.NormalizeDate(CStr(v)), Globalization.CultureInfo.InvariantCulture))
                        Out.Write(CByte(8)) : Out.Write((t.Date - New DateTime(1900, 1, 1)).Days)
                        Out.Write(CUInt(Math.Min(Math.Round(t.TimeOfDay.TotalMilliseconds * 0.3), 25919999)))
                    Case "dec"
                        Dim x = Decimal.Round(Convert.ToDecimal(v), scales(i))
                        Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(x) * CDec(10 ^ scales(i))))
                        Out.Write(CByte(17)) : Out.Write(CByte(If(x < 0, 0, 1)))
                        Out.Write(bits(0)) : Out.Write(bits(1)) : Out.Write(bits(2)) : Out.Write(0)
                    Case Else
                        Dim s = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                        If k = "max" Then
                            Out.Write(CLng(s.Length * 2)) : Out.Write(s.Length * 2) : Out.Write(s.ToCharArray())
                            If s.Length > 0 Then Out.Write(0)
                        Else
                            Out.Write(CUShort(s.Length * 2)) : Out.Write(s.ToCharArray())
                        End If
                End Select
            Next
        Next
        Return rows.Count
    End Function

    ' Transaction manager requests: begin, commit, rollback.
    Sub Transaction(ByVal d As Byte())
        ' Only request 5 begins and only 7 commits; any other request rolls back. The transaction
        ' descriptor sent back is always 1, unlike SQL Server, which gives each transaction its
        ' own descriptor.
        Dim req = BitConverter.ToUInt16(d, BitConverter.ToInt32(d, 0))
        SyncLock Gate
            Using cmd As New SqliteCommand(If(req = 5, "BEGIN", If(req = 7, "COMMIT", "ROLLBACK")), Db)
                cmd.ExecuteNonQuery()
            End Using
        End SyncLock
        Out.Write(CByte(&HE3)) : Out.Write(CUShort(11)) : Out.Write(CByte(If(req = 5, 8, If(req = 7, 9, 10))))
        If req = 5 Then
            Out.Write(CByte(8)) : Out.Write(1L) : Out.Write(CByte(0))
        Else
            Out.Write(CByte(0)) : Out.Write(CByte(8)) : Out.Write(1L)
        End If
        Done(&HFD, 0, 0, 0)
    End Sub

    Sub EnvChange(ByVal kind As Byte, ByVal value As String, ByVal old As String)
        Out.Write(CByte(&HE3)) : Out.Write(CUShort(3 + 2 * (value.Length + old.Length))) : Out.Write(kind)
        BVarChar(value) : BVarChar(old)
    End Sub

    Sub Done(ByVal token As Integer, ByVal status As Integer, ByVal command As Integer, ByVal count As Long)
        Out.Write(CByte(token)) : Out.Write(CUShort(status)) : Out.Write(CUShort(command)) : Out.Write(count)
    End Sub

    Sub BVarChar(ByVal s As String)
        Out.Write(CByte(s.Length)) : Out.Write(s.ToCharArray())
    End Sub
End Class
