Namespace ASP
''' <summary>
''' Page class for the website-information list; its body markup is written by __RenderContent.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class WebsiteInfolist
    Inherits Global.WebsiteInfolist

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' Relative paths of this page, such as MasterPageFile set in __BuildControlTree, resolve
        ' against this path, so "masterpage.master" is taken from ~/Admin/.
        Me.AppRelativeVirtualPath = "~/Admin/WebsiteInfolist.aspx"
        ' The shared fields are filled only by the first instance; every later instance of the
        ' page reuses the same markup bytes and dependency list.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' A VB array bound of 5 gives six elements, indexes 0 to 5, one for each file below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/WebsiteInfolist.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/WebsiteInfolist.aspx.vb"
            ' The page's markup file, the menu control, the master page and their code files are
            ' registered so a change to any of them is tied to this page.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' The content region has no child controls of its own; all of its output comes from
        ' __RenderContent when the region renders.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the title, the upper pager, the grid and the lower pager. When Export is non-empty
    ''' (printer-friendly view), the pagers and add links are left out.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' The recordset is opened at render time and closed near the end of this method, after the
        ' grid rows have been read; TotalRecs is read below but not set in this method.
        WebsiteInfo_list.Recordset = WebsiteInfo_list.LoadRecordset()
        WebsiteInfo_list.StartRec = 1
        ' A DisplayRecs of zero or less means all records on one page: with 45 records DisplayRecs
        ' becomes 45, so StartRec 1 gives StopRec 45 further down.
        If WebsiteInfo_list.DisplayRecs <= 0 Then WebsiteInfo_list.DisplayRecs = WebsiteInfo_list.TotalRecs
        ' SetUpStartRec is skipped only when ExportAll is on and an export is under way, which
        ' keeps StartRec at 1 so the export covers every record.
        If Not WebsiteInfo.ExportAll OrElse Not ew_NotEmpty(WebsiteInfo.Export) Then WebsiteInfo_list.SetUpStartRec()
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(WebsiteInfo.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        WebsiteInfo_list.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        WebsiteInfo_list.ShowPageHeader()
        WebsiteInfo_list.ShowMessage()
        __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
        ' The upper pager is written even when there are no records, so its panel can show the
        ' no-record, no-permission or enter-criteria message; exports leave it out.
        If ew_Empty(WebsiteInfo.Export) Then __RenderPanel(__w, "ewGridUpperPanel")
        __w.Write(vbCrLf & "<form name=""fWebsiteInfolist"" id=""fWebsiteInfolist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""WebsiteInfo"" />" & vbCrLf & "<div id=""gmp_WebsiteInfo"" class=""ewGridMiddlePanel"">" & vbCrLf)
        ' With no records the grid table is left out, but the form, its hidden table name and the
        ' middle div are still written and closed after this block.
        If WebsiteInfo_list.TotalRecs > 0 Then
            __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            __w.Write(WebsiteInfo.TableCustomInnerHtml)
            __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
            ' List options are prepared before the header; the left options come before the field
            ' columns and the right ones after, the same order the body rows use, so header and
            ' body columns line up.
            WebsiteInfo_list.RenderListOptions()
            WebsiteInfo_list.ListOptions.Render("header", "left")
            ' Header cells for the two fields, in the same order as the body cells below; both
            ' places check Visible, so a hidden field drops its header and its cells together.
            For Each fld As cField In New cField() {WebsiteInfo.WebsiteName_AR, WebsiteInfo.WebsiteName_EN}
                If fld.Visible Then
                    ' An empty SortUrl gives a plain caption cell; otherwise the header becomes a
                    ' clickable block that calls ew_Sort with the URL.
                    If WebsiteInfo.SortUrl(fld) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(fld.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(WebsiteInfo.SortUrl(fld))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(fld.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        ' The arrow shows the field's current sort: up for ASC, down for DESC, and
                        ' an empty cell for any other value.
                        If fld.Sort = "ASC" Then
                            __w.Write("&#9650;")
                        ElseIf fld.Sort = "DESC" Then
                            __w.Write("&#9660;")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
            Next
            WebsiteInfo_list.ListOptions.Render("header", "right")
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
            ' Worked example with 45 records, StartRec 21 and DisplayRecs 20: 45 > 21 + 20 - 1 =
            ' 40, so StopRec is 40; with StartRec 41 the test 45 > 60 fails and StopRec is 45. An
            ' export of all records always stops at TotalRecs.
            If WebsiteInfo.ExportAll AndAlso ew_NotEmpty(WebsiteInfo.Export) Then
                WebsiteInfo_list.StopRec = WebsiteInfo_list.TotalRecs
            ElseIf WebsiteInfo_list.TotalRecs > WebsiteInfo_list.StartRec + WebsiteInfo_list.DisplayRecs - 1 Then
                WebsiteInfo_list.StopRec = WebsiteInfo_list.StartRec + WebsiteInfo_list.DisplayRecs - 1
            Else
                WebsiteInfo_list.StopRec = WebsiteInfo_list.TotalRecs
            End If
            Dim bEof As Boolean
            ' Rows before StartRec are read and counted but not written: with StartRec 21, twenty
            ' rows are read and RecCnt rises by twenty before the loop below.
            If WebsiteInfo_list.Recordset IsNot Nothing AndAlso WebsiteInfo_list.Recordset.HasRows Then
                For i As Integer = 1 To WebsiteInfo_list.StartRec - 1
                    If WebsiteInfo_list.Recordset.Read() Then WebsiteInfo_list.RecCnt += 1
                Next
            ElseIf Not WebsiteInfo.AllowAddDeleteRow AndAlso WebsiteInfo_list.StopRec = 0 Then
                WebsiteInfo_list.StopRec = WebsiteInfo.GridAddRowCount
            End If
            ' An aggregate-init pass is rendered once before the data rows with fresh attributes;
            ' RowCnt is then set to 0 so the first written row is numbered 1.
            WebsiteInfo.RowType = EW_ROWTYPE_AGGREGATEINIT
            WebsiteInfo.ResetAttrs()
            WebsiteInfo_list.RenderRow()
            WebsiteInfo_list.RowCnt = 0
            ' Each pass advances RecCnt by one until it reaches StopRec, so the loop writes
            ' StopRec - StartRec + 1 rows, e.g. rows 21 to 40.
            Do While WebsiteInfo_list.RecCnt < WebsiteInfo_list.StopRec
                ' No row is read in gridadd mode; otherwise reading continues until Read first
                ' returns False, and after that bEof stops any further Read while RecCnt still
                ' advances.
                If WebsiteInfo.CurrentAction <> "gridadd" AndAlso Not bEof Then bEof = Not WebsiteInfo_list.Recordset.Read()
                WebsiteInfo_list.RecCnt += 1
                If WebsiteInfo_list.RecCnt >= WebsiteInfo_list.StartRec Then
                    WebsiteInfo_list.RowCnt += 1
                    ' KeyCount takes RowIndex converted to an integer, 0 when the value can't be
                    ' converted.
                    WebsiteInfo_list.KeyCount = ew_ConvertToInt(WebsiteInfo_list.RowIndex)
                    ' Attributes and the CSS class are cleared for every row, so nothing set for
                    ' the previous row carries over.
                    WebsiteInfo.ResetAttrs()
                    WebsiteInfo.CssClass = ""
                    ' In gridadd mode no values are loaded from the recordset; otherwise the
                    ' current reader row fills the fields.
                    If WebsiteInfo.CurrentAction <> "gridadd" Then WebsiteInfo_list.LoadRowValues(WebsiteInfo_list.Recordset)
                    WebsiteInfo.RowType = EW_ROWTYPE_VIEW
                    ' Mouse-over, mouse-out and click handlers go into RowAttrs before RenderRow,
                    ' and RowAttributes writes them into this row's tr tag.
                    ew_SetAttr(WebsiteInfo.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    ' RenderRow runs after the row values and RowType are set so the fields' view
                    ' values reflect this row; the list options are rendered after it.
                    WebsiteInfo_list.RenderRow()
                    WebsiteInfo_list.RenderListOptions()
                    __w.Write(vbCrLf & vbTab & "<tr")
                    __w.Write(WebsiteInfo.RowAttributes)
                    __w.Write(">" & vbCrLf)
                    WebsiteInfo_list.ListOptions.Render("body", "left")
                    If WebsiteInfo.WebsiteName_AR.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(WebsiteInfo.WebsiteName_AR.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(WebsiteInfo.WebsiteName_AR.ViewAttributes)
                        __w.Write(">")
                        __w.Write(WebsiteInfo.WebsiteName_AR.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "<a name=""")
                        ' Each row gets an anchor named from the page object's name and the row
                        ' number, e.g. "<PageObjName>_row_3" for the third row written, so the
                        ' rows of one page have distinct anchors.
                        __w.Write(WebsiteInfo_list.PageObjName & "_row_" & WebsiteInfo_list.RowCnt)
                        __w.Write(""" id=""")
                        __w.Write(WebsiteInfo_list.PageObjName & "_row_" & WebsiteInfo_list.RowCnt)
                        __w.Write("""></a></td>" & vbCrLf & vbTab)
                    End If
                    If WebsiteInfo.WebsiteName_EN.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(WebsiteInfo.WebsiteName_EN.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(WebsiteInfo.WebsiteName_EN.ViewAttributes)
                        __w.Write(">")
                        __w.Write(WebsiteInfo.WebsiteName_EN.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    WebsiteInfo_list.ListOptions.Render("body", "right")
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                End If
            Loop
            __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
        ' The reader is closed and disposed once the grid is written; the lower pager that follows
        ' uses only the counts and the Pager object.
        If WebsiteInfo_list.Recordset IsNot Nothing Then
            WebsiteInfo_list.Recordset.Close()
            WebsiteInfo_list.Recordset.Dispose()
        End If
        ' The lower pager appears only when there are records and no export is under way.
        If WebsiteInfo_list.TotalRecs > 0 AndAlso ew_Empty(WebsiteInfo.Export) Then __RenderPanel(__w, "ewGridLowerPanel")
        __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
        WebsiteInfo_list.ShowPageFooter()
    End Sub

    ''' <summary>
    ''' Writes a pager panel (above or below the grid): the page links, the page number box, the
    ''' record range, the records-per-page choice and the add link. Both panels share one Pager.
    ''' </summary>
    Private Sub __RenderPanel(ByVal __w As HtmlTextWriter, ByVal cssClass As String)
        ' The panel's wrapper class is the one passed in: "ewGridUpperPanel" or
        ' "ewGridLowerPanel".
        __w.Write(vbCrLf & "<div class=""" & cssClass & """>" & vbCrLf)
        ' In gridadd and gridedit modes no pager form is written, but the add link below still is.
        If WebsiteInfo.CurrentAction <> "gridadd" AndAlso WebsiteInfo.CurrentAction <> "gridedit" Then
            __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
            ' The first panel to render creates the pager from StartRec, DisplayRecs and TotalRecs
            ' as they stand then; the other panel reuses that same object.
            If WebsiteInfo_list.Pager Is Nothing Then WebsiteInfo_list.Pager = New cPrevNextPager(WebsiteInfo_list.StartRec, WebsiteInfo_list.DisplayRecs, WebsiteInfo_list.TotalRecs)
            ' As Object, the pager's members are resolved when the code runs, so a member name
            ' that the pager lacks fails only at that point.
            Dim pager As Object = WebsiteInfo_list.Pager
            ' With records, the panel shows the page links, the page number box and the record
            ' range; without, it shows one message instead.
            If pager.RecordCount > 0 Then
                __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                __w.Write(Language.Phrase("Page"))
                __w.Write("&nbsp;</span></td>" & vbCrLf)
                __RenderPagerButton(__w, pager.FirstButton, "PagerFirst")
                __RenderPagerButton(__w, pager.PrevButton, "PagerPrevious")
                ' The box's name "pageno" matches EW_PAGE_NO.
                __w.Write(vbCrLf & vbTab & "<td><input type=""text"" name=""pageno"" id=""pageno"" value=""")
                __w.Write(pager.CurrentPage)
                __w.Write(""" size=""4"" /></td>" & vbCrLf)
                __RenderPagerButton(__w, pager.NextButton, "PagerNext")
                __RenderPagerButton(__w, pager.LastButton, "PagerLast")
                __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                __w.Write(Language.Phrase("Of"))
                __w.Write("&nbsp;")
                __w.Write(pager.PageCount)
                __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                __w.Write(Language.Phrase("Record"))
                __w.Write("&nbsp;")
                __w.Write(pager.FromIndex)
                __w.Write("&nbsp;")
                __w.Write(Language.Phrase("To"))
                __w.Write("&nbsp;")
                __w.Write(pager.ToIndex)
                __w.Write("&nbsp;")
                __w.Write(Language.Phrase("Of"))
                __w.Write("&nbsp;")
                __w.Write(pager.RecordCount)
                __w.Write("</span>" & vbCrLf)
            Else
                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                ' Permission is checked first, so a user who may not list sees NoPermission
                ' whatever the search state.
                If Not Security.CanList Then
                    __w.Write(Language.Phrase("NoPermission"))
                ElseIf WebsiteInfo_list.SearchWhere = "0=101" Then
                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                Else
                    __w.Write(Language.Phrase("NoRecord"))
                End If
                __w.Write("</span>" & vbCrLf & vbTab)
            End If
            __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
            ' The records-per-page choice is shown only when there are records.
            If WebsiteInfo_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                __w.Write(Language.Phrase("RecordsPerPage"))
                ' The hidden t repeats the table name, and the select's name matches
                ' EW_TABLE_REC_PER_PAGE; a change submits the pager form, which has no method
                ' attribute, so the browser sends it with GET.
                __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""WebsiteInfo"" />" & vbCrLf & "<select name=""RecPerPage"" id=""RecPerPage"" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf)
                For Each n As Integer In New Integer() {20, 50, 100}
                    __w.Write("<option value=""" & n & """")
                    ' Only a DisplayRecs of exactly 20, 50 or 100 marks an option; any other
                    ' value, such as 45 after showing all records, marks none and the browser
                    ' shows the first option.
                    If WebsiteInfo_list.DisplayRecs = n Then __w.Write(" selected=""selected""")
                    __w.Write(">" & n & "</option>" & vbCrLf)
                Next
                __w.Write("</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
            End If
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
        ' The add link depends only on the add permission, so it appears in every mode, including
        ' gridadd and gridedit.
        If Security.CanAdd Then
            __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
            __w.Write(WebsiteInfo_list.AddUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("AddLink"))
            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
    End Sub

    ' A pager button: a link to its start record when enabled, otherwise its caption alone.
    Private Sub __RenderPagerButton(ByVal __w As HtmlTextWriter, ByVal button As Object, ByVal phraseId As String)
        __w.Write(vbTab & "<td>")
        If button.Enabled Then
            ' "start=" is appended to PageUrl as it stands: a PageUrl ending in "?" and a button
            ' start of 21 give "...?start=21".
            __w.Write("<a href=""" & WebsiteInfo_list.PageUrl & "start=" & button.Start & """>" & Language.Phrase(phraseId) & "</a>")
        Else
            __w.Write(Language.Phrase(phraseId))
        End If
        __w.Write("</td>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As WebsiteInfolist)
        ' Code page 65001 is UTF-8.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The page's body becomes the "Content" template for the master page set above.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The markup bytes are handed over before the control tree is built, so any write from the
        ' resource has them available.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' The shared dependency list made in the constructor is added to each instance.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1138795217
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
