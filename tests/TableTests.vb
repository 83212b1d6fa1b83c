' The rules that the table classes add to cTable.
<Collection("Site")>
Public Class TableTests

    ''' <summary>
    ''' Maps a table name to its table class, all built on the same page; any name not listed,
    ''' "UploadFiles" included, falls through to cUploadFiles.
    ''' </summary>
    Private Shared Function Table(ByVal p As TestPage, ByVal name As String) As cTable
        Select Case name
            Case "Agents" : Return New cAgents(p)
            Case "ClientCompany" : Return New cClientCompany(p)
            Case "CompanyBranchContactDictionary" : Return New cCompanyBranchContactDictionary(p)
            Case "CompanyApplicationServices" : Return New cCompanyApplicationServices(p)
            Case Else : Return New cUploadFiles(p)
        End Select
    End Function

    ''' <summary>
    ''' The keys string holds one comma-separated value per key field, in KeyFields order; the "7 OR
    ''' 1=1" case expects a filter that matches no row.
    ''' </summary>
    <Theory>
    <InlineData("Agents", "7", "[AgentID] = 7")>
    <InlineData("Agents", "7 OR 1=1", "0=1")>
    <InlineData("ClientCompany", "5,1", "[ClientID] = 5 AND [CompanyID] = 1")>
    <InlineData("CompanyBranchContactDictionary", "7,2", "[BranchID] = 7 AND [LanguageID] = 2")>
    Public Sub KeyFilter(ByVal name As String, ByVal keys As String, ByVal expected As String)
        Dim t As cTable = Table(Site.Context(), name)
        For i As Integer = 0 To t.KeyFields.Count - 1
            ' The key string must have at least as many parts as there are key fields, or indexing
            ' the split throws.
            t.KeyFields(i).CurrentValue = keys.Split(","c)(i)
        Next
        Assert.Equal(expected, t.KeyFilter)
    End Sub

    ' The default order until a header is clicked; the clicked field's order is kept in the session
    ' for its table alone, and a click without a type reverses it
    <Fact>
    Public Sub SortOrders()
        Dim p As TestPage = Site.Context()
        Dim t As New cApplicationServices(p)
        ' Before any header is clicked, the table's default order applies.
        Assert.Equal("[ApplicationID] ASC,[ServiceName] ASC", t.SqlOrderBy)
        t.CurrentOrder = "ServiceName"
        t.CurrentOrderType = "DESC"
        ' CurrentOrder names ServiceName, so ApplicationID's sort is cleared and ServiceName takes
        ' the DESC type.
        t.UpdateSort(t.ApplicationID)
        t.UpdateSort(t.ServiceName)
        Assert.Equal({"", "DESC"}, {t.ApplicationID.Sort, t.ServiceName.Sort})
        ' A fresh instance on the same page reads the stored order from the session.
        Assert.EndsWith("ORDER BY [ServiceName] DESC", New cApplicationServices(p).ListSQL)
        ' ClientCompany has no stored order, so the session order is per table.
        Assert.Equal("", New cClientCompany(p).SessionOrderBy)
        ' With no type given, clicking ServiceName again flips its DESC to ASC.
        t.CurrentOrderType = ""
        t.UpdateSort(t.ServiceName)
        Assert.Equal("[ServiceName] ASC", t.SessionOrderBy)
    End Sub

    ' Update writes the given columns of the key's row, with the values as parameters
    <Fact>
    Public Sub Update_ChangesOnlyTheGivenFieldOfTheKeysRow()
        ' Two rows are inserted so that the row just below the newest one, id - 1, can show it was
        ' left alone.
        For i As Integer = 1 To 2
            Site.Exec("INSERT INTO Agents (AgentName_Unused, CountryID, Phone, Email, Show, Date_Add) VALUES ('Update test', 1, '100', 'u@x.com', 1, '2026-01-02 10:00:00')")
        Next
        Dim id As Integer = Site.Exec("SELECT MAX(AgentID) FROM Agents")
        Dim before = Site.Row("SELECT * FROM Agents WHERE AgentID = @p0", id)
        Dim p As TestPage = Site.Context()
        ' The table writes through its own connection, which is disposed before the result is read
        ' back.
        p.Conn = New cConnection
        Dim t As New cAgents(p)
        t.AgentID.CurrentValue = id
        Dim rs As New OrderedDictionary
        ' A quote and a semicolon in the value must be stored as written, since values go in as
        ' parameters.
        t.Phone.SetDbValue(rs, "O'Hara 1; DROP TABLE Agents", DBNull.Value, False)
        Assert.Equal(1, t.Update(rs))
        p.Conn.Dispose()
        before("Phone") = "O'Hara 1; DROP TABLE Agents"
        ' The whole row must match its earlier state, apart from Phone.
        Assert.Equal(before, Site.Row("SELECT * FROM Agents WHERE AgentID = @p0", id))
        Assert.Equal("100", Site.Exec("SELECT Phone FROM Agents WHERE AgentID = @p0", id - 1))
    End Sub

    ' Fields whose names differ from their columns: captions and form names by field, SQL by column
    <Theory>
    <InlineData("Agents", "x_zEmail", "Email")>
    <InlineData("CompanyApplicationServices", "x_zEmail", "Email")>
    <InlineData("UploadFiles", "x_zUpload", "Upload")>
    Public Sub FieldNamesMapToColumns(ByVal name As String, ByVal fldVar As String, ByVal column As String)
        Dim t As cTable = Table(Site.Context(), name)
        Dim f As cField = t.Fields.Find(Function(x) x.FldVar = fldVar)
        Assert.Equal({column, "[" & column & "]", column}, {f.FldName, f.FldExpression, f.FldCaption})
        Dim rs As New OrderedDictionary
        f.SetDbValue(rs, "v", DBNull.Value, False)
        ' The record is keyed by the column name, not by the field's form name.
        Assert.Equal(column, rs.Keys.Cast(Of String).Single())
        Assert.Contains("order=" & column & "&", t.SortUrl(f))
    End Sub
End Class
