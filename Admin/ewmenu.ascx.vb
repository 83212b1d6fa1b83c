' Menu of the master page: a link to each list page that the user may list.
Public Class ewmenu
    Inherits System.Web.UI.UserControl

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim p As AspNetMaker9_Travel_System_Centralized = CType(Page, AspNetMaker9_Travel_System_Centralized)
        If p.Security Is Nothing OrElse p.Language Is Nothing Then Exit Sub
        writer.Write("<ul class=""ewMenu"">")
        For Each t As String In New String() {"ApplicationServices", "ClientCompany", "CompanyApplicationServices", "WebsiteInfo"}
            If p.Security.AllowList(t) Then writer.Write("<li><a href=""" & t & "list.aspx"">" & p.Language.TablePhrase(t, "TblCaption") & "</a></li>")
        Next
        writer.Write("</ul>" & vbCrLf)
    End Sub
End Class
