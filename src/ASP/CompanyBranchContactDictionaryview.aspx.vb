' Renders a read-only detail view of one CompanyBranchContactDictionary record inside the master
' page's "Content" placeholder. The first construction loads the shared string resource and
' file-dependency list once. FrameworkInitialize then points the page at that resource, builds the
' control tree and registers the dependencies. The tree builder attaches a template whose only job
' is to install __RenderContent as the render delegate, so the page markup is written by that
' method at render time. __RenderContent reads values already prepared on
' CompanyBranchContactDictionary and CompanyBranchContactDictionary_view (visibility, captions,
' attributes, view values, URLs) and writes a title, action links, a two-column field table and,
' outside export mode, script blocks.
Option Strict Off
Option Explicit On

Imports System.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class CompanyBranchContactDictionaryview
    Inherits Global.CompanyBranchContactDictionaryview

    ''' <summary>
    ''' These three fields are Shared, so they are set once per application domain and reused by
    ''' every later instance; __initialized is the guard that keeps the constructor from reloading
    ''' them.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' The virtual path is set on every construction, before the one-time setup. Relative paths
        ' such as the master page file in __BuildControlTree are resolved against ~/Admin/.
        Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchContactDictionaryview.aspx"
        If Not __initialized Then
            ' The string resource is read here, in the constructor, so it is available when
            ' FrameworkInitialize later passes it to SetStringResourcePointer.
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(5) declares six slots, indexes 0 through 5, and each one is filled
            ' below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/CompanyBranchContactDictionaryview.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/CompanyBranchContactDictionaryview.aspx.vb"
            ' The wrapped list is kept in a shared field and is handed to
            ' AddWrappedFileDependencies for every instance in FrameworkInitialize.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Server.ScriptTimeout is measured in seconds. Unlike the shared setup above, this line
        ' runs on every construction, so it applies to each request.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent(__ctrl As Control)
        ' No child controls are created for the content template. The container only gets a render
        ' delegate, so all of its output comes from __RenderContent.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(__w As HtmlTextWriter, parameterContainer As Control)
        __w.Write(vbCrLf)
        ' The same ew_Empty(Export) test gates every interactive part: the validation script, the
        ' navigation links and the startup script. An export request therefore gets only the
        ' title, the export options, the page header, the message and the field table.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(CompanyBranchContactDictionary.Export) Then
            ' The validation line is written between two stored segments of the page's string
            ' resource, which are chosen by offset and length.
            Me.WriteUTF8ResourceString(__w, 4073, 677, True)
            __w.Write(vbCrLf & "CompanyBranchContactDictionary_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 4750, 380, True)
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("View"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(CompanyBranchContactDictionary.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        ' Export options are rendered in both modes, between the table caption and the closing
        ' paragraph tag.
        CompanyBranchContactDictionary_view.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(CompanyBranchContactDictionary.Export) Then
            __w.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            __w.Write(CompanyBranchContactDictionary_view.ListUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("BackToList"))
            __w.Write("</a>&nbsp;" & vbCrLf)
            ' Each action link appears only when the matching Security permission is true, and
            ' always in the order add, edit, delete.
            If Security.CanAdd Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchContactDictionary_view.AddUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageAddLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanEdit Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchContactDictionary_view.EditUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageEditLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanDelete Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchContactDictionary_view.DeleteUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageDeleteLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' Header and message output come after the link paragraph and before the grid, and they
        ' are produced in both modes.
        CompanyBranchContactDictionary_view.ShowPageHeader()
        CompanyBranchContactDictionary_view.ShowMessage()
        ' The grid is nested as outer table, middle panel div and inner ewTable. The closing tags
        ' written after the field rows must match this order.
        __w.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Each field block follows one pattern. When Visible is false, the whole row is skipped.
        ' Otherwise it writes a row with id r_<field>, a caption header cell, and a value cell
        ' with CellAttributes that wraps a div carrying ViewAttributes and ViewValue.
        If CompanyBranchContactDictionary.BranchID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BranchID""")
            ' RowAttributes is read from the table object and not from the field, so every visible
            ' row gets the same row attributes.
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.BranchID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.BranchID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.BranchID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.BranchID.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.LanguageID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.LanguageID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.LanguageID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.LanguageID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.LanguageID.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Title.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Title""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Title.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Title.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.Title.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.Title.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Details.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Details""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Details.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Details.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.Details.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.Details.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Sort.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Sort.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Sort.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.Sort.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.Sort.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Show.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Show.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Show.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' Show is rendered as a checkbox instead of text. It is checked only when CurrentValue
            ' converts to exactly "1". For example, an integer 1 becomes "1" and is checked, while
            ' 0, "True" or Nothing (which Convert.ToString turns into an empty string) are
            ' unchecked.
            If Convert.ToString(CompanyBranchContactDictionary.Show.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(CompanyBranchContactDictionary.Show.ViewValue)
                ' The disabled attribute and the onclick form reset keep the box display-only. The
                ' value attribute carries ViewValue, while the checked state comes from
                ' CurrentValue.
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(CompanyBranchContactDictionary.Show.ViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.UserID_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.UserID_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.UserID_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.UserID_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Date_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Date_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.Date_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.Date_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.UserID_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.UserID_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.UserID_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.UserID_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchContactDictionary.Date_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
            __w.Write(CompanyBranchContactDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchContactDictionary.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchContactDictionary.Date_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchContactDictionary.Date_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchContactDictionary.Date_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the inner table, the middle panel div and the outer grid table in the reverse of
        ' the order in which they were opened.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        CompanyBranchContactDictionary_view.ShowPageFooter()
        ' The placeholder startup script block is emitted only outside export mode.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(CompanyBranchContactDictionary.Export) Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(__ctrl As CompanyBranchContactDictionaryview)
        ' Code page 65001 is UTF-8, which matches the UTF-8 resource segments that __RenderContent
        ' writes.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        ' Culture is initialized before the content template is added, so Language phrases and
        ' formatted view values are produced under the request culture.
        Me.InitializeCulture()
        ' The template name "Content" must match a placeholder in the master page. Its builder
        ' calls __BuildControlContent on the placeholder's container.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        ' A single line-break literal is the only sub-object added directly to the page.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The pointer has to be set before rendering, because WriteUTF8ResourceString reads from
        ' it. The resource was loaded in the constructor, which runs before this method.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' The dependency list covers the page, the menu control, the master page and their code
        ' files, so a change to any of them is tied to this page.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' The same fixed value is returned for every instance of this page type.
        Return 1707335573
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
        ' Request processing is passed straight to the base page with no extra steps.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
