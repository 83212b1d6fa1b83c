' Each job of the site as a user runs it, over HTTP against the site started by the fixture.
<Collection("Site")>
Public Class JobTests

    ''' <summary>
    ''' Each call makes a new Web with its own cookie jar and logs in as the administrator, so tests
    ''' never share a session; the login's response is thrown away, so a failed login only shows up
    ''' in later assertions.
    ''' </summary>
    Private Shared Function Admin() As Web
        Dim w As New Web
        w.Login("admin", "admin")
        Return w
    End Function

    ' Total of the list's "Records x to y of n"
    Private Shared Function Total(ByVal html As String) As Integer
        ' Reads n from the pager text, whose words are joined by &nbsp;; if the text is missing,
        ' the group's value is an empty string and CInt throws, so a page without a pager fails
        ' the test rather than giving zero.
        Return CInt(Regex.Match(html, "Records&nbsp;\d+&nbsp;to&nbsp;\d+&nbsp;of&nbsp;(\d+)").Groups(1).Value)
    End Function

    ' Rows on the page of a list
    Private Shared Function Rows(ByVal html As String) As Integer
        ' Counts elements named like Agents_list_row_3, one for each record shown; for 25 records
        ' at 20 a page, the first page gives 20.
        Return Regex.Matches(html, "name=""\w+_list_row_\d+""").Count
    End Function

    ' Links of the menu
    Private Shared Function Menu(ByVal html As String) As String
        ' First cuts out the menu's ul, up to its first closing tag, then keeps the prefix of each
        ' link ending in list.aspx, joined by spaces in page order, so the expected strings depend
        ' on menu order; "." does not match a newline here, so the menu must be on one line to be
        ' found.
        Return String.Join(" ", Regex.Matches(Regex.Match(html, "<ul class=""ewMenu"">.*?</ul>").Value, "href=""(\w+)list.aspx""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>
    ''' The steps must run in this order on one Web: the refused login gives no access, the edit
    ''' page then redirects to login, and the good login sends the visitor back to that edit page;
    ''' remember:=True adds type=a, which gives the cookie that is copied below.
    ''' </summary>
    <Fact>
    Public Sub Login_RefusesWrongPassword_ReturnsToAskedPage_RemembersLogin()
        Dim w As New Web
        Assert.Contains("Incorrect user name or password", w.Login("admin", "wrong").Body)
        Assert.Equal("/Admin/login.aspx", w.Get("Agentsedit.aspx?AgentID=7").Location)
        Assert.Equal("/Admin/Agentsedit.aspx?AgentID=7", w.Login("admin", "admin", remember:=True).Location)
        Assert.Equal(200, w.Get("WebsiteInfolist.aspx").Status)

        ' A new session with only the remembered login's cookie
        Dim again As New Web
        ' Copies only the Travel_System_Centralized cookie for the site's URL into a new jar, so
        ' this visitor has no session cookie; the bare New Web after it shows that without this
        ' cookie the list page sends the visitor to login.
        again.Cookies.Add(w.Cookies.GetCookies(New Uri(Site.BaseUrl))("Travel_System_Centralized"))
        Assert.Equal(200, again.Get("WebsiteInfolist.aspx").Status)
        Assert.Equal("/Admin/login.aspx", New Web().Get("WebsiteInfolist.aspx").Location)
    End Sub

    <Fact>
    Public Sub Menu_LinksTheListsTheUserMayList()
        Assert.Equal("ApplicationServices ClientCompany CompanyApplicationServices WebsiteInfo", Menu(Admin().Get("WebsiteInfolist.aspx").Body))
        ' No list bit on CompanyApplicationServices, no row for ClientCompany
        Site.AddUser("menuuser", 11, "ApplicationServices", 8, "CompanyApplicationServices", 16 + 32, "WebsiteInfo", 8 + 16)
        ' A new Web starts without the administrator's cookies, so what it sees comes only from
        ' menuuser's level 11 rights.
        Dim w As New Web
        Assert.Equal("/Admin/ApplicationServiceslist.aspx", w.Login("menuuser", "pw").Location)
        Assert.Equal("ApplicationServices WebsiteInfo", Menu(w.Get("WebsiteInfolist.aspx").Body))
    End Sub

    <Fact>
    Public Sub Permissions_TurnAwayWithoutEditOrListRights()
        ' Each test uses its own user level (11 to 14 here), because AddUser deletes every
        ' permission row of the level it is given.
        Site.AddUser("permuser", 12, "Agents", 8 + 16, "ApplicationServices", 8)
        Dim w As New Web
        w.Login("permuser", "pw")
        ' Without the edit bit, the edit page redirects to the table's list, which this user may
        ' open; a table with no rights row sends the user to login instead.
        Assert.Equal("/Admin/Agentslist.aspx", w.Get("Agentsedit.aspx?AgentID=1").Location)
        Assert.Equal("/Admin/login.aspx", w.Get("WebsiteInfolist.aspx").Location)
        Assert.Equal(200, w.Get("ApplicationServiceslist.aspx").Status)
    End Sub

    <Fact>
    Public Sub AgentsEdit_ShowsActiveCountries_SavesWithStamp_RefusesEmptyName_AndUnknownAgent()
        Site.Exec("INSERT INTO Agents (AgentName_Unused, CountryID, Phone, Show) VALUES ('Agent One', 1, '123', 1)")
        Dim id As Integer = Site.Exec("SELECT MAX(AgentID) FROM Agents")
        Dim w As Web = Admin()
        Dim form As String = w.Get("Agentsedit.aspx?AgentID=" & id).Body
        Assert.Contains("value=""Agent One""", form)
        ' The fixture seeds Egypt as country 1 and France as its only inactive country, so
        ' France's absence shows that the dropdown lists only active countries.
        Assert.Matches("<option value=""1"" selected=""selected"">\s*Egypt", form)
        Assert.Contains("Jordan", form)
        Assert.DoesNotContain("France", form)

        ' The agent name comes last, so each post can append a name or nothing; an empty name
        ' tests the required-field check.
        Dim post As String = "t=Agents&a_edit=U&x_AgentID=" & id & "&x_CountryID=3&x_Phone=555&x_zEmail=a%40b.com&x_Show=1&x_AgentName_Unused="
        Dim r As Web.Response = w.Post("Agentsedit.aspx", post & "Agent+Two")
        Assert.Equal("/Admin/Agentslist.aspx", r.Location)
        Dim row = Site.Row("SELECT * FROM Agents WHERE AgentID = @p0", id)
        ' The values are turned into strings so one comparison covers them all; the save must also
        ' set Date_Edit to a time near the test's clock, with a margin of two minutes back and one
        ' minute ahead.
        Assert.Equal({"Agent Two", "3", "555", "a@b.com", "1"}, {row("AgentName_Unused"), row("CountryID"), row("Phone"), row("Email"), row("UserID_Edit")}.Select(Function(v) Convert.ToString(v)))
        Assert.InRange(Convert.ToDateTime(row("Date_Edit")), Now.AddMinutes(-2), Now.AddMinutes(1))
        ' Show is turned off by posting x_Show=0, not by leaving the field out.
        w.Post("Agentsedit.aspx", post.Replace("x_Show=1", "x_Show=0") & "Agent+Two")
        Assert.Equal(0, CInt(Site.Exec("SELECT Show FROM Agents WHERE AgentID = @p0", id)))

        ' Neither refused post may write to the row: the first carries Phone 777, so Phone still
        ' being 555 shows it was not saved.
        Assert.Contains("Please enter required field - Agent Name", w.Post("Agentsedit.aspx", post.Replace("x_Phone=555", "x_Phone=777")).Body)
        Assert.Contains("Incorrect integer - Agent ID", w.Post("Agentsedit.aspx", post.Replace("x_AgentID=" & id, "x_AgentID=x") & "Agent+Three").Body)
        Assert.Equal("555", Site.Exec("SELECT Phone FROM Agents WHERE AgentID = @p0", id))

        ' An unknown id redirects to the list, and the "No records found" message is shown on the
        ' next page fetched, even on a valid edit page.
        Assert.Equal("/Admin/Agentslist.aspx", w.Get("Agentsedit.aspx?AgentID=99999").Location)
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", w.Get("Agentsedit.aspx?AgentID=" & id).Body)
    End Sub

    <Fact>
    Public Sub UploadFilesEdit_StoresFile_RefusesType_RemovesFile()
        Site.Exec("INSERT INTO UploadFiles (CompanyID, Title) VALUES (1, 'Terms')")
        Dim id As Integer = Site.Exec("SELECT MAX(UploadID) FROM UploadFiles")
        Dim w As Web = Admin()
        Dim fields As String = "t=UploadFiles&a_edit=U&x_UploadID=" & id & "&x_CompanyID=2&x_Title=Terms&a_zUpload="
        ' Where the site keeps the file: the web root's Admin/upload folder, under the posted file
        ' name.
        Dim stored As String = Site.WebRoot & "Admin/upload/terms.txt"

        Assert.Equal("/Admin/UploadFileslist.aspx", w.PostFile("UploadFilesedit.aspx", fields & "3", "x_zUpload", "terms.txt", Encoding.UTF8.GetBytes("terms")).Location)
        Assert.Equal("terms.txt", Site.Exec("SELECT Upload FROM UploadFiles WHERE UploadID = @p0", id))
        Assert.Equal("terms", File.ReadAllText(stored))

        ' The refused .exe post must leave the stored name as it was.
        Assert.Contains("File type is not allowed.", w.PostFile("UploadFilesedit.aspx", fields & "3", "x_zUpload", "tool.exe", {77, 90}).Body)
        Assert.Equal("terms.txt", Site.Exec("SELECT Upload FROM UploadFiles WHERE UploadID = @p0", id))

        ' Passing Nothing as the file name makes PostFile send only the fields; with this upload
        ' action, the column becomes NULL and the file is removed from disk.
        Assert.Equal("/Admin/UploadFileslist.aspx", w.PostFile("UploadFilesedit.aspx", fields & "2", Nothing, Nothing, Nothing).Location)
        Assert.IsType(Of DBNull)(Site.Exec("SELECT Upload FROM UploadFiles WHERE UploadID = @p0", id))
        Assert.False(File.Exists(stored))
    End Sub

    ' 25 rows (row n shows valueFmt of n) in a list of 20 a page: a looked-up name (WebsiteInfo's
    ' list shows none: its other name then), paging, a header sort and its reset, printer-friendly view
    <Theory>
    <InlineData("ApplicationServices", "INSERT INTO ApplicationServices (ApplicationID, ServiceName) VALUES (1, @p0)", "S{0:00}", "ServiceName", "<div>Booking</div>")>
    <InlineData("ClientCompany", "INSERT INTO ClientCompany (ClientID, CompanyID) VALUES (@p0, 2)", "1{0:00}", "ClientID", "<div>Beta Co</div>")>
    <InlineData("WebsiteInfo", "INSERT INTO WebsiteInfo (WebsiteName_AR, WebsiteName_EN) VALUES ('AR', @p0)", "S{0:00}", "WebsiteName_EN", "<div>AR</div>")>
    Public Sub List_ShowsLookups_Pages_Sorts_Prints(ByVal table As String, ByVal insert As String, ByVal valueFmt As String, ByVal sortField As String, ByVal shown As String)
        ' With S{0:00}, row 7 is S07, so text order matches number order (S01 to S25), and the
        ' sort checks depend on that; 1{0:00} gives 101 to 125 in the same way.
        For n As Integer = 1 To 25
            Site.Exec(insert, String.Format(valueFmt, n))
        Next
        ' A list cell as the page renders it; for n = 5 and S{0:00} this gives <div>S05</div>.
        Dim cell = Function(n As Integer) "<div>" & String.Format(valueFmt, n) & "</div>"
        Dim w As Web = Admin(), list As String = table & "list.aspx"

        Dim html As String = w.Get(list).Body
        Assert.Equal({25, 20}, {Total(html), Rows(html)})
        Assert.Contains(shown, html)
        Assert.Contains(cell(1), html)
        ' start is the number of the first record shown, so 21 shows records 21 to 25; pageno=2
        ' reaches the same five records by page number.
        Assert.Equal(5, Rows(w.Get(list & "?start=21").Body))
        Assert.Equal(20, Rows(w.Get(list & "?RecPerPage=20").Body))
        html = w.Get(list & "?pageno=2").Body
        Assert.Equal(5, Rows(html))
        Assert.Contains(cell(25), html)

        html = w.Get(list & "?order=" & sortField & "&ordertype=DESC").Body
        ' A descending sort puts row 25 before row 24 and pushes row 1 off the first page; after
        ' resetsort, the order is ascending again and row 25 is on page two.
        Assert.True(html.IndexOf(cell(25)) < html.IndexOf(cell(24)) AndAlso Not html.Contains(cell(1)), "descending")
        html = w.Get(list & "?cmd=resetsort").Body
        Assert.True(html.IndexOf(cell(1)) < html.IndexOf(cell(2)) AndAlso Not html.Contains(cell(25)), "default order")

        ' The print view shows all 25 rows on one page, with no pager and no menu.
        html = w.Get(list & "?export=print").Body
        Assert.Equal(25, Rows(html))
        Assert.DoesNotContain("ewPager", html)
        Assert.DoesNotContain("ewMenu", html)
    End Sub

    <Fact>
    Public Sub CompanyApplicationServicesList_SearchesByCompanyAndDates_KeepsSearch_Resets_RefusesBadDate()
        ' Only the third row matches the search: the first is company 1 but dated too early, and
        ' the second is in range but belongs to company 2.
        Site.Exec("INSERT INTO CompanyApplicationServices (CompanyID, ApplicationID, ApplicationServiceID, FromDate) VALUES (1, 1, 1, '2026-01-01'), (2, 1, 1, '2026-03-01'), (1, 2, 1, '2026-05-01')")
        Dim w As Web = Admin(), list As String = "CompanyApplicationServiceslist.aspx"
        ' For each search field, x and z are the first value and operator, v the condition joining
        ' them, and y and w the second value and operator; here this means FromDate >= 15/02/2026
        ' AND <= 31/12/2026, URL-encoded.
        Dim dates As String = "&x_FromDate=15/02/2026&z_FromDate=%3E%3D&v_FromDate=AND&y_FromDate=31/12/2026&w_FromDate=%3C%3D"

        Dim html As String = w.Get(list & "?cmd=search&z_CompanyID=%3D&x_CompanyID=1" & dates).Body
        Assert.Equal(1, Total(html))
        Assert.Contains("<div>01/05/2026</div>", html)
        ' A stored name is shown as text, in the panel's list and in the cells
        Assert.Matches(">\s*Alpha &amp; &lt;b&gt;Co&lt;/b&gt;\s*</option>", html)
        Assert.Contains("<div>Alpha &amp; &lt;b&gt;Co&lt;/b&gt;</div>", html)
        ' A plain request keeps the last search: still one record, and the date box shows the
        ' searched value again.
        html = w.Get(list).Body
        Assert.Equal(1, Total(html))
        Assert.Contains("name=""x_FromDate"" id=""x_FromDate"" value=""15/02/2026""", html)
        Assert.Matches("CompanyApplicationServices_Archivelist.aspx\?showmaster=CompanyApplicationServices&ComAppServ_ID=\d+"">Details Company Application Services Archive</a>", html)
        ' Each date field's "Pick date" image opens its calendar
        For Each field In {"x_FromDate", "y_FromDate", "x_ToDate", "y_ToDate"}
            Assert.Contains("id=""cal_" & field & """", html)
            Assert.Contains("<script type=""text/javascript"">ew_CreateCalendar(""" & field & """);</script>", html)
        Next

        ' cmd=reset drops the kept search; the impossible date 31/02 then gives an error and no
        ' filter, so the total stays at 3.
        Assert.Equal(3, Total(w.Get(list & "?cmd=reset").Body))
        html = w.Get(list & "?cmd=search&x_FromDate=31/02/2026&z_FromDate=%3E%3D").Body
        Assert.Contains("Incorrect date, format = dd/mm/yyyy - From Date", html)
        Assert.Equal(3, Total(html))

        ' The search panel's service list, filled by the lookup page for the chosen application
        Dim lookup As String = "ewlookup.aspx?f=2&s=" & Regex.Match(html, "id=""s_x_ApplicationServiceID"" value=""([^""]*)""").Groups(1).Value
        ' The s value is copied from the panel's hidden s_x_ApplicationServiceID input; among the
        ' services, only Invoices belongs to application 2, so the lookup for f=2 returns that
        ' single id and name pair.
        Site.Exec("INSERT INTO ApplicationServices (ApplicationID, ServiceName) VALUES (1, 'Hotel search'), (2, 'Invoices')")
        Try
            html = w.Get(lookup).Body
            Assert.Matches("^\[\[""\d+"",""Invoices""\]\]$", html)
            ' A visitor who is not logged in gets an empty array.
            Assert.Equal("[]", New Web().Get(lookup).Body)
        Finally
            ' Removes the two services even when an assertion fails, so other tests that count
            ' ApplicationServices rows are not affected.
            Site.Exec("DELETE FROM ApplicationServices WHERE ServiceName IN ('Hotel search', 'Invoices')")
        End Try

        ' A kept search keeps its page; a new search opens on its first record
        w.Get(list & "?cmd=search&x_FromDate=01/01/2026&z_FromDate=%3E%3D&RecPerPage=1")
        ' With RecPerPage=1, each record is its own page; start=3 moves to the third record, a
        ' plain request keeps that place, and new criteria start again at record 1.
        w.Get(list & "?start=3")
        Assert.Contains("Records&nbsp;3&nbsp;to", w.Get(list).Body)
        Assert.Contains("Records&nbsp;1&nbsp;to", w.Get(list & "?z_CompanyID=%3D&x_CompanyID=1").Body)

        ' No archive detail column for a user who may not list the archive
        Site.AddUser("casuser", 14, "CompanyApplicationServices", 8)
        Dim u As New Web
        u.Login("casuser", "pw")
        ' casuser may list this table but has no rights on the archive table, so the empty nowrap
        ' cell of the details column must not appear.
        Assert.DoesNotContain("<td style=""white-space: nowrap;""></td>", u.Get(list).Body)
    End Sub

    <Fact>
    Public Sub CompanyBranchContactDictionaryView_ShowsRecord_LinksByPermission_NoRecord()
        ' BranchID and LanguageID together are the key in each link; UserID_Add 1 is shown as
        ' Administrator and Date_Add in the day-first format.
        Site.Exec("INSERT INTO CompanyBranchContactDictionary (BranchID, LanguageID, Title, Details, Sort, Show, UserID_Add, Date_Add) VALUES (7, 2, 'Head office', 'Main street 1', 3, 1, 1, '2026-01-03 09:30:00')")
        Dim page As String = "CompanyBranchContactDictionaryview.aspx?BranchID=7&LanguageID=2"
        Dim html As String = Admin().Get(page).Body
        For Each s In {"<div>Head office</div>", "<div>Main street 1</div>", "<div>Administrator</div>", "<div>03/01/2026 09:30:00</div>", "CompanyBranchContactDictionarylist.aspx", "CompanyBranchContactDictionaryadd.aspx", "CompanyBranchContactDictionaryedit.aspx?BranchID=7&LanguageID=2", "CompanyBranchContactDictionarydelete.aspx?BranchID=7&LanguageID=2"}
            Assert.Contains(s, html)
        Next

        ' viewuser's only bits are 16 on this table, so the page shows the record and the list
        ' link but no add, edit or delete links.
        Site.AddUser("viewuser", 13, "CompanyBranchContactDictionary", 16)
        Dim w As New Web
        w.Login("viewuser", "pw")
        html = w.Get(page).Body
        Assert.Contains("<div>Head office</div>", html)
        Assert.Contains("CompanyBranchContactDictionarylist.aspx", html)
        Assert.DoesNotMatch("CompanyBranchContactDictionary(add|edit|delete)\.aspx", html)

        ' A key pair with no record redirects to the table's list.
        Assert.Equal("/Admin/CompanyBranchContactDictionarylist.aspx", w.Get("CompanyBranchContactDictionaryview.aspx?BranchID=9&LanguageID=2").Location)
    End Sub
End Class
