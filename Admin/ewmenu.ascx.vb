' Menu of the master page: a link to each list page that the user may list.
Public Class ewmenu
    Inherits System.Web.UI.UserControl

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim p As AspNetMaker9_Travel_System_Centralized = CType(Page, AspNetMaker9_Travel_System_Centralized)
        If p.Security Is Nothing OrElse p.Language Is Nothing Then Exit Sub
        Dim links As String = ""
        For Each t As String In New String() {"ApplicationServices", "ClientCompany", "CompanyApplicationServices", "WebsiteInfo"}
            If p.Security.AllowList(t) Then links &= "<li><a href=""" & t & "list.aspx"">" & p.Language.TablePhrase(t, "TblCaption") & "</a></li>"
        Next
        If links <> "" Then writer.Write("<ul class=""ewMenu"">" & links & "</ul>" & vbCrLf)
    End Sub
End Class
