' The shared functions and classes of the base page that the jobs rest on.
Public Class CommonTests

    ' Advanced search SQL of one field ("F"): a number field (ADO type 3), a date field (135) or a
    ' text field (202)
    <Theory>
    <InlineData(202, "=", "O'Neil", "[F] = 'O''Neil'")>
    <InlineData(3, "<>", "5", "[F] <> 5")>
    <InlineData(3, "<", "5", "[F] < 5")>
    <InlineData(3, "<=", "5", "[F] <= 5")>
    <InlineData(3, ">", "5", "[F] > 5")>
    <InlineData(135, ">=", "2026-02-15", "[F] >= '2026-02-15'")>
    <InlineData(202, "LIKE", "ab", "[F] LIKE '%ab%'")>
    <InlineData(202, "NOT LIKE", "ab", "[F] NOT LIKE '%ab%'")>
    <InlineData(202, "STARTS WITH", "ab", "[F] LIKE 'ab%'")>
    <InlineData(202, "IS NULL", "", "[F] IS NULL")>
    <InlineData(202, "IS NOT NULL", "", "[F] IS NOT NULL")>
    <InlineData(3, "=", "x", "(1=0)")>
    <InlineData(202, "=", "", "")>
    Public Sub SearchSql_OneOperator(ByVal fldType As Integer, ByVal opr As String, ByVal value As String, ByVal expected As String)
        Dim fld As New cField("T", "T", "x_F", "F", "[F]", fldType, 7, False)
        Assert.Equal(expected, ew_GetSearchSql(fld, value, opr, "", "", ""))
    End Sub

    ' Two values: BETWEEN takes both, other operators are joined by the condition
    <Theory>
    <InlineData("BETWEEN", "1", "", "5", "", "[F] BETWEEN 1 AND 5")>
    <InlineData("BETWEEN", "1", "", "", "", "")>
    <InlineData(">=", "1", "AND", "5", "<=", "([F] >= 1 AND [F] <= 5)")>
    <InlineData("=", "1", "OR", "5", "=", "([F] = 1 OR [F] = 5)")>
    <InlineData(">=", "1", "AND", "", "<=", "[F] >= 1")>
    <InlineData(">=", "", "OR", "5", "<=", "[F] <= 5")>
    Public Sub SearchSql_TwoValues(ByVal opr As String, ByVal value As String, ByVal cond As String, ByVal value2 As String, ByVal opr2 As String, ByVal expected As String)
        Dim fld As New cField("T", "T", "x_F", "F", "[F]", 3, 0, False)
        Assert.Equal(expected, ew_GetSearchSql(fld, value, opr, cond, value2, opr2))
    End Sub

    ' Format 7 is a day-first date, 11 a day-first date and time; unformat gives the database form
    <Fact>
    Public Sub Dates_FormatAndUnformatAreInverses()
        Dim d As New DateTime(2026, 2, 5, 13, 4, 5)
        Assert.Equal("05/02/2026", ew_FormatDateTime(d, 7))
        Assert.Equal("05/02/2026 13:04:05", ew_FormatDateTime(d, 11))
        Assert.Equal("2026-02-05", ew_UnformatDateTime("05/02/2026", 7))
        Assert.Equal("2026-02-05 13:04:05", ew_UnformatDateTime("05/02/2026 13:04:05", 11))
        Assert.Equal("05/02/2026 13:04:05", ew_FormatDateTime(ew_UnformatDateTime("05/02/2026 13:04:05", 11), 11))
        Assert.Equal("31/02/2026", ew_UnformatDateTime("31/02/2026", 7))
    End Sub

    <Theory>
    <InlineData("31/12/2026", True)>
    <InlineData("5/2/2026 13:04", True)>
    <InlineData("", True)>
    <InlineData("12/31/2026", False)>
    <InlineData("31/02/2026", False)>
    <InlineData("2026-12-31", False)>
    Public Sub Dates_DayFirstCheck(ByVal value As String, ByVal ok As Boolean)
        Assert.Equal(ok, ew_CheckEuroDate(value))
    End Sub

    ' Page, pages, records shown, and each button's start and whether it is enabled (+ or -)
    <Theory>
    <InlineData(1, 45, "1/3 1-20 1- 1- 21+ 41+")>
    <InlineData(21, 45, "2/3 21-40 1+ 1+ 41+ 41+")>
    <InlineData(41, 45, "3/3 41-45 1+ 21+ 61- 41-")>
    <InlineData(1, 0, "1/0 0-0 1- 1- 21- 1-")>
    Public Sub Pager(ByVal start As Integer, ByVal total As Integer, ByVal expected As String)
        Dim p As New cPrevNextPager(start, 20, total)
        Dim btn = Function(b As cPagerItem) b.Start & IIf(b.Enabled, "+", "-")
        Assert.Equal(expected, String.Format("{0}/{1} {2}-{3} {4} {5} {6} {7}", p.CurrentPage, p.PageCount, p.FromIndex, p.ToIndex, btn(p.FirstButton), btn(p.PrevButton), btn(p.NextButton), btn(p.LastButton)))
    End Sub

    <Theory>
    <InlineData("", "Saved", "Saved")>
    <InlineData("No records found", "Saved", "No records found<br />Saved")>
    <InlineData("Saved", "", "Saved")>
    Public Sub Messages_JoinByLine(ByVal msg As String, ByVal add As String, ByVal expected As String)
        ew_AddMessage(msg, add)
        Assert.Equal(expected, msg)
    End Sub

    <Theory>
    <InlineData("", "[A] = 1", "[A] = 1")>
    <InlineData("[A] = 1", "[B] = 2", "([A] = 1) AND ([B] = 2)")>
    <InlineData("[A] = 1", "", "[A] = 1")>
    Public Sub Filters_JoinWithAnd(ByVal filter As String, ByVal add As String, ByVal expected As String)
        ew_AddFilter(filter, add)
        Assert.Equal(expected, filter)
    End Sub

    ' The lookup page decrypts what the view encrypted: texts of a whole block, of part of one, and
    ' of more than one byte a character
    <Theory>
    <InlineData("SELECT 1")>
    <InlineData("SELECT [ServiceName] FROM [ApplicationServices] WHERE [ApplicationID] IN ({filter_value})")>
    <InlineData("SELECT N'Zürich'")>
    Public Sub Lookups_DecryptWhatWasEncrypted(ByVal sql As String)
        Assert.Equal(sql, cTEA.Decrypt(cTEA.Encrypt(sql, EW_RANDOM_KEY), EW_RANDOM_KEY))
        Assert.NotEqual(sql, cTEA.Decrypt(cTEA.Encrypt(sql, EW_RANDOM_KEY), "another key"))
    End Sub
End Class
