Namespace ASP
''' <summary>
''' Page class of the login page; its body markup is written by __RenderContent.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class login
    Inherits Global.login

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' Relative paths, such as MasterPageFile set in __BuildControlTree, resolve against
        ' ~/Admin/.
        Me.AppRelativeVirtualPath = "~/Admin/login.aspx"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' The content region's output comes entirely from __RenderContent.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("LoginPage"))
        __w.Write("</p>" & vbCrLf)
        ' Any message is written between the title and the form.
        login_page.ShowMessage()
        ' The form posts back to login.aspx itself.
        __w.Write("<form name=""flogin"" id=""flogin"" action=""login.aspx"" method=""post"">" & vbCrLf & "<table class=""ewTable"">" & vbCrLf)
        ' The user name is written back into the box, HTML-encoded, so a failed attempt keeps what
        ' was typed.
        __w.Write("<tr><td>" & Language.Phrase("Username") & "</td><td><input type=""text"" name=""username"" id=""username"" value=""" & ew_HtmlEncode(login_page.Username) & """ /></td></tr>" & vbCrLf)
        ' The password box never gets a value, so the password is not sent back in the page.
        __w.Write("<tr><td>" & Language.Phrase("Password") & "</td><td><input type=""password"" name=""password"" id=""password"" /></td></tr>" & vbCrLf)
        ' The remember-me box posts "a" under the name "type" and starts checked when LoginType is
        ' "a".
        __w.Write("<tr><td>&nbsp;</td><td><label><input type=""checkbox"" name=""type"" id=""type"" value=""a""" & IIf(login_page.LoginType = "a", " checked=""checked""", "") & " />" & Language.Phrase("RememberMe") & "</label></td></tr>" & vbCrLf)
        __w.Write("</table>" & vbCrLf & "<p><input type=""submit"" name=""btnsubmit"" id=""btnsubmit"" value=""" & ew_BtnCaption(Language.Phrase("Login")) & """ /></p>" & vbCrLf & "</form>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As login)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Unlike the list page, no string resource or file dependencies are registered here.
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
