' Stands in for Microsoft SQL Server so that the site runs here: a TDS server that hands every statement to SQLite.
' Turns the SQL Server statements the site sends into statements that SQLite runs.
Module SqlText
    Private ReadOnly DatePattern As New Regex("^(\d{4})[/-](\d{1,2})[/-](\d{1,2})(?:[ T](\d{1,2}):(\d{1,2})(?::(\d{1,2}))?(?:\.\d+)?)?$")

    ' [dbo]. prefixes go, N'...' becomes '...', date literals become 'yyyy-MM-dd HH:mm:ss' (the stored form).
    Function Translate(ByVal sql As String) As String
        Dim sb As New StringBuilder, code As New StringBuilder, i = 0
        While i < sql.Length
            If sql(i) = "'"c Then
                Dim j = i + 1
                Do
                    j = sql.IndexOf("'"c, j)
                    If j < 0 Then j = sql.Length - 1 : Exit Do
                    If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 2 Else Exit Do
                Loop
                If code.Length > 0 AndAlso Char.ToUpperInvariant(code(code.Length - 1)) = "N"c AndAlso (code.Length = 1 OrElse Not (Char.IsLetterOrDigit(code(code.Length - 2)) OrElse code(code.Length - 2) = "_"c)) Then code.Length -= 1
                sb.Append(Regex.Replace(code.ToString(), "(\[dbo\]|\bdbo)\s*\.\s*", "", RegexOptions.IgnoreCase))
                code.Clear()
                Dim lit = sql.Substring(i + 1, Math.Max(j - i - 1, 0))
                sb.Append("'").Append(If(DatePattern.IsMatch(lit), NormalizeDate(lit), lit)).Append("'")
                i = j + 1
            Else
                code.Append(sql(i))
                i += 1
            End If
        End While
        Return sb.Append(Regex.Replace(code.ToString(), "(\[dbo\]|\bdbo)\s*\.\s*", "", RegexOptions.IgnoreCase)).ToString()
    End Function

    ' Splits a batch at the semicolons outside quotes and brackets; SELECT TOP n becomes LIMIT n.
    Function Statements(ByVal sql As String) As List(Of String)
        Dim list As New List(Of String), start = 0, quote As Char = Nothing
        For i = 0 To sql.Length
            If i = sql.Length OrElse (quote = Nothing AndAlso sql(i) = ";"c) Then
                Dim s = sql.Substring(start, i - start)
                Dim top = Regex.Match(s, "^\s*SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?\s+", RegexOptions.IgnoreCase)
                If top.Success Then s = "SELECT " & s.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
                If s.Trim() <> "" Then list.Add(s)
                start = i + 1
            ElseIf quote <> Nothing Then
                If sql(i) = quote Then quote = Nothing
            ElseIf sql(i) = "'"c OrElse sql(i) = """"c Then
                quote = sql(i)
            ElseIf sql(i) = "["c Then
                quote = "]"c
            End If
        Next
        Return list
    End Function

    ' 'yyyy/M/d[ H:m[:s]]' (any of / and -) as 'yyyy-MM-dd HH:mm:ss'.
    Function NormalizeDate(ByVal s As String) As String
        Dim m = DatePattern.Match(s)
        If Not m.Success Then Return s
        Dim n = Function(k As Integer) If(m.Groups(k).Success, Integer.Parse(m.Groups(k).Value), 0)
        Return String.Format("{0:0000}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}", n(1), n(2), n(3), n(4), n(5), n(6))
    End Function

    ' A parameter's value as SQLite stores it.
    Function ToSqlite(ByVal v As Object) As Object
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is String Then Return NormalizeDate(CStr(v))
        Return v
    End Function
End Module
