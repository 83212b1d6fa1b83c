' Frame of every page: the menu, left out of exports (printer-friendly view), and the page's content.
Public Class masterpage
    Inherits System.Web.UI.MasterPage

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        FindControl("menu").Visible = ew_Empty(gsExport)
    End Sub
End Class
