' The user-level rights of cAdvancedSecurity, read from the database of the site's fixture.
<Collection("Site")>
Public Class SecurityTests

    Public Sub New()
        Site.AddUser("clerk", 5, "Agents", 1 + 8 + 16, "ApplicationServices", 8)
    End Sub

    Private Shared Function Rights(ByVal s As cAdvancedSecurity) As String
        Return IIf(s.CanAdd, "A", "-") & IIf(s.CanDelete, "D", "-") & IIf(s.CanEdit, "E", "-") & IIf(s.CanList, "L", "-") & IIf(s.CanView, "V", "-") & IIf(s.CanSearch, "S", "-")
    End Function

    ' The administrator has every right; another level has its bits, and none on a table without a row
    <Theory>
    <InlineData("admin", "admin", "Users", "ADELVS")>
    <InlineData("clerk", "pw", "Agents", "A--LV-")>
    <InlineData("clerk", "pw", "Users", "------")>
    Public Sub RightsOnTheCurrentTable(ByVal user As String, ByVal password As String, ByVal table As String, ByVal expected As String)
        Site.Context()
        Dim s As New cAdvancedSecurity(Nothing)
        Assert.True(s.ValidateUser(user, password, False))
        s.LoadCurrentUserLevel(table)
        Assert.Equal(expected, Rights(s))
    End Sub

    <Fact>
    Public Sub AllowListAndEditForAnotherTable()
        Site.Context()
        Dim s As New cAdvancedSecurity(Nothing)
        Assert.False(s.AllowList("ApplicationServices"))
        s.ValidateUser("clerk", "pw", False)
        s.LoadCurrentUserLevel("Agents")
        Assert.True(s.AllowList("ApplicationServices"))
        Assert.False(s.AllowEdit("ApplicationServices"))
        Assert.False(s.AllowList("WebsiteInfo"))
        Assert.Equal("A--LV-", Rights(s))
    End Sub
End Class
