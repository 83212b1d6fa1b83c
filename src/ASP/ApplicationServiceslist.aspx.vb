' Renders a paged, sortable list of application service records, with ApplicationID and
' ServiceName columns, inside a master page, writing all of its content markup straight to an
' HtmlTextWriter. The constructor loads the shared string resource and dependency list once.
' FrameworkInitialize attaches them to each instance and builds the control tree, and the single
' content template hands rendering to __RenderContent. That method loads the recordset and settles
' the start and stop record numbers. It then writes an upper pager panel, the sortable header row
' and one table row per record on the page, closes the recordset, and writes a lower pager panel
' when records exist. When an export format is requested, it leaves out scripts, pagers and add
' links, and export-all widens the range to every record.
Imports System.Web
Imports System.Web.UI
Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
''' <summary>
''' Shared fields below are filled by the first instance constructed and reused by every later
''' instance in the same application domain.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class ApplicationServiceslist
    Inherits Global.ApplicationServiceslist

    ''' <summary>
    ''' Set at the end of the first constructor run, so the string resource and dependency list are
    ''' built only once and later instances skip that block.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource. FrameworkInitialize points each instance at it so
    ''' WriteUTF8ResourceString in __RenderContent can copy blocks from it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the dependency paths, attached to each instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' The app-relative path is assigned on every construction, before and independent of the
        ' one-time block.
        Me.AppRelativeVirtualPath = "~/Admin/ApplicationServiceslist.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' An upper bound of 5 gives six slots, indexes 0 to 5, one per path below: the page,
            ' its menu control, its master page and their code files. Adding a dependency means
            ' raising the bound too.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/ApplicationServiceslist.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/ApplicationServiceslist.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Set on every construction, outside the one-time block, so each instance applies this
        ' script timeout whatever the server default is.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' The content template's build step only attaches __RenderContent as the render delegate,
        ' so all output of the Content region comes from that method at render time rather than
        ' from child controls.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole Content region. The order matters: the recordset, StartRec and DisplayRecs
    ''' are settled before the upper pager is built, and the header row is written before the body
    ''' loop. The recordset is closed after the body loop and before the lower pager, which works
    ''' only from counts.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf)
        ' Client-side script blocks are written only when no export format is requested, so
        ' exported output carries no script.
        If ew_Empty(ApplicationServices.Export) Then
            ' Copies a stored block of the string resource by offset and length. The validation
            ' flag line is written between two such blocks, so their order has to stay as is.
            Me.WriteUTF8ResourceString(__w, 3031, 600, True)
            __w.Write(vbCrLf & "ApplicationServices_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 3631, 442, True)
        End If
        ' Loaded once here and consumed forward-only through Read calls in the body loop; it is
        ' closed near the end of this method.
        ApplicationServices_list.Recordset = ApplicationServices_list.LoadRecordset()
        ApplicationServices_list.StartRec = 1
        ' A page size of zero or less means show everything: DisplayRecs becomes TotalRecs, so 0
        ' with 37 records gives a page of 37.
        If ApplicationServices_list.DisplayRecs <= 0 Then ApplicationServices_list.DisplayRecs = ApplicationServices_list.TotalRecs
        ' StartRec stays 1 only when every record is being exported; otherwise SetUpStartRec may
        ' move it to the first record of the requested page. The same condition decides StopRec
        ' further down.
        If Not ApplicationServices.ExportAll OrElse Not ew_NotEmpty(ApplicationServices.Export) Then ApplicationServices_list.SetUpStartRec()
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(ApplicationServices.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        ' The export links are written on the title line, right after the table caption.
        ApplicationServices_list.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ApplicationServices_list.ShowPageHeader()
        ApplicationServices_list.ShowMessage()
        __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
        ' The upper panel, holding the pager, page-size selector and add link, is left out when
        ' exporting.
        If ew_Empty(ApplicationServices.Export) Then
            __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
            ' Neither pager nor page-size selector is shown during the gridadd or gridedit
            ' actions.
            If ApplicationServices.CurrentAction <> "gridadd" AndAlso ApplicationServices.CurrentAction <> "gridedit" Then
                __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                ' Created lazily, so the lower panel reuses this same pager instead of building a
                ' second one. Its inputs are the StartRec, DisplayRecs and TotalRecs values
                ' settled above.
                If ApplicationServices_list.Pager Is Nothing Then ApplicationServices_list.Pager = New cPrevNextPager(ApplicationServices_list.StartRec, ApplicationServices_list.DisplayRecs, ApplicationServices_list.TotalRecs)
                If ApplicationServices_list.Pager.RecordCount > 0 Then
                    __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Page"))
                    __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                    ' Each of the first, previous, next and last buttons is a link when enabled,
                    ' with start= and the target record number appended directly to PageUrl. When
                    ' disabled, it is a greyed image with no link.
                    If ApplicationServices_list.Pager.FirstButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(ApplicationServices_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(ApplicationServices_list.Pager.FirstButton.Start)
                        __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                    If ApplicationServices_list.Pager.PrevButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(ApplicationServices_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(ApplicationServices_list.Pager.PrevButton.Start)
                        __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    ' The pageno box sits in ewpagerform, which has no method or action, so
                    ' submitting it sends pageno back to the same page as a GET query.
                    __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                    __w.Write("pageno")
                    __w.Write(""" id=""")
                    __w.Write("pageno")
                    __w.Write(""" value=""")
                    __w.Write(ApplicationServices_list.Pager.CurrentPage)
                    __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                    If ApplicationServices_list.Pager.NextButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(ApplicationServices_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(ApplicationServices_list.Pager.NextButton.Start)
                        __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                    If ApplicationServices_list.Pager.LastButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(ApplicationServices_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(ApplicationServices_list.Pager.LastButton.Start)
                        __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(ApplicationServices_list.Pager.PageCount)
                    __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Record"))
                    __w.Write("&nbsp;")
                    __w.Write(ApplicationServices_list.Pager.FromIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("To"))
                    __w.Write("&nbsp;")
                    __w.Write(ApplicationServices_list.Pager.ToIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(ApplicationServices_list.Pager.RecordCount)
                    __w.Write("</span>" & vbCrLf)
                Else
                    ' With no records the pager area shows a single message: no-permission when
                    ' listing is not allowed, a search prompt when SearchWhere equals the literal
                    ' "0=101", and a no-records message otherwise.
                    If Security.CanList Then
                        If ApplicationServices_list.SearchWhere = "0=101" Then
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("EnterSearchCriteria"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoRecord"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    Else
                        __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("NoPermission"))
                        __w.Write("</span>" & vbCrLf & vbTab)
                    End If
                End If
                __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                ' The page-size selector is written only when there is at least one record.
                If ApplicationServices_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                    __w.Write(Language.Phrase("RecordsPerPage"))
                    __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ApplicationServices"" />" & vbCrLf & "<select name=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" id=""")
                    __w.Write("RecPerPage")
                    ' Choosing an option submits the pager form at once, sending RecPerPage along
                    ' with the hidden t field naming the table.
                    __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                    ' Only 20, 50 and 100 are offered. When DisplayRecs is any other value, such
                    ' as 37 after the fallback above, no option is marked and the browser shows
                    ' the first option, 20, as selected.
                    If ApplicationServices_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                    __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                    If ApplicationServices_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                    __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                    If ApplicationServices_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                    __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                End If
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
            ' The add link appears only when the current user may add records.
            If Security.CanAdd Then
                __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                __w.Write(ApplicationServices_list.AddUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("AddLink"))
                __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
        End If
        ' The main grid form posts back to the page. The table inside it is written only when
        ' TotalRecs is above zero, so an empty result leaves just the empty middle panel.
        __w.Write(vbCrLf & "<form name=""fApplicationServiceslist"" id=""fApplicationServiceslist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""ApplicationServices"" />" & vbCrLf & "<div id=""gmp_ApplicationServices"" class=""ewGridMiddlePanel"">" & vbCrLf)
        If ApplicationServices_list.TotalRecs > 0 Then
            __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            __w.Write(ApplicationServices.TableCustomInnerHtml)
            __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
            ' List options are rendered before the header so the option columns on the left and
            ' right line up with those written in each body row.
            ApplicationServices_list.RenderListOptions()
            ApplicationServices_list.ListOptions.Render("header", "left")
            If ApplicationServices.ApplicationID.Visible Then
                ' An empty sort URL gives a plain caption. Otherwise the cell calls ew_Sort with
                ' that URL on mouse-down and shows an up arrow for ASC, a down arrow for DESC and
                ' no arrow for any other Sort value.
                If ApplicationServices.SortUrl(ApplicationServices.ApplicationID) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(ApplicationServices.ApplicationID.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(ApplicationServices.SortUrl(ApplicationServices.ApplicationID))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(ApplicationServices.ApplicationID.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If ApplicationServices.ApplicationID.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf ApplicationServices.ApplicationID.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' Same header pattern as the ApplicationID column, applied to ServiceName.
            If ApplicationServices.ServiceName.Visible Then
                If ApplicationServices.SortUrl(ApplicationServices.ServiceName) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(ApplicationServices.ServiceName.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(ApplicationServices.SortUrl(ApplicationServices.ServiceName))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(ApplicationServices.ServiceName.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If ApplicationServices.ServiceName.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf ApplicationServices.ServiceName.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ApplicationServices_list.ListOptions.Render("header", "right")
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
            ' StopRec is the last record number shown. Export-all takes every record; otherwise it
            ' is StartRec plus DisplayRecs minus 1, capped at TotalRecs. For example, with
            ' StartRec 21 and DisplayRecs 20, 45 records gives 40 and 35 records gives 35.
            If ApplicationServices.ExportAll AndAlso ew_NotEmpty(ApplicationServices.Export) Then
                ApplicationServices_list.StopRec = ApplicationServices_list.TotalRecs
            Else
                If ApplicationServices_list.TotalRecs > ApplicationServices_list.StartRec + ApplicationServices_list.DisplayRecs - 1 Then
                    ApplicationServices_list.StopRec = ApplicationServices_list.StartRec + ApplicationServices_list.DisplayRecs - 1
                Else
                    ApplicationServices_list.StopRec = ApplicationServices_list.TotalRecs
                End If
            End If
            Dim bEof As Boolean
            Dim i As Integer
            ' Rows before StartRec are read and counted but not shown, which moves the
            ' forward-only reader to the page's first row. With StartRec 21 this reads up to 20
            ' rows, and RecCnt rises only for rows actually read.
            If ApplicationServices_list.Recordset IsNot Nothing AndAlso ApplicationServices_list.Recordset.HasRows Then
                For i = 1 To ApplicationServices_list.StartRec - 1
                    If ApplicationServices_list.Recordset.Read() Then
                        ApplicationServices_list.RecCnt += 1
                    End If
                Next
            ElseIf Not ApplicationServices.AllowAddDeleteRow AndAlso ApplicationServices_list.StopRec = 0 Then
                ApplicationServices_list.StopRec = ApplicationServices.GridAddRowCount
            End If
            ' One aggregate-init render pass runs before any data row, with attributes reset
            ' first.
            ApplicationServices.RowType = EW_ROWTYPE_AGGREGATEINIT
            ApplicationServices.ResetAttrs()
            ApplicationServices_list.RenderRow()
            ' RowCnt counts only rows written on this page, starting from 1, and supplies the
            ' number in each row's anchor name.
            ApplicationServices_list.RowCnt = 0
            bEof = False
            ' Runs until RecCnt reaches StopRec. Outside gridadd each pass reads one row, and once
            ' a Read returns false no further reads are attempted. In gridadd nothing is read and
            ' rows are rendered without loading values.
            Do While ApplicationServices_list.RecCnt < ApplicationServices_list.StopRec
                If ApplicationServices.CurrentAction <> "gridadd" AndAlso Not bEof Then
                    bEof = Not ApplicationServices_list.Recordset.Read()
                End If
                ApplicationServices_list.RecCnt += 1
                ' Passes where RecCnt is still below StartRec are counted but write nothing.
                If ApplicationServices_list.RecCnt >= ApplicationServices_list.StartRec Then
                    ApplicationServices_list.RowCnt += 1
                    ApplicationServices_list.KeyCount = ew_ConvertToInt(ApplicationServices_list.RowIndex)
                    ' Attributes and the CSS class are cleared for each row so nothing from the
                    ' previous row carries over before the mouse-over, mouse-out and click
                    ' handlers are attached.
                    ApplicationServices.ResetAttrs()
                    ApplicationServices.CssClass = ""
                    If ApplicationServices.CurrentAction <> "gridadd" Then
                        ApplicationServices_list.LoadRowValues(ApplicationServices_list.Recordset)
                    End If
                    ' RowType is set to view and RenderRow runs after LoadRowValues, so the cell
                    ' and view values written below belong to the current row.
                    ApplicationServices.RowType = EW_ROWTYPE_VIEW
                    ew_SetAttr(ApplicationServices.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    ApplicationServices_list.RenderRow()
                    ApplicationServices_list.RenderListOptions()
                    __w.Write(vbCrLf & vbTab & "<tr")
                    __w.Write(ApplicationServices.RowAttributes)
                    __w.Write(">" & vbCrLf)
                    ApplicationServices_list.ListOptions.Render("body", "left")
                    If ApplicationServices.ApplicationID.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(ApplicationServices.ApplicationID.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(ApplicationServices.ApplicationID.ViewAttributes)
                        __w.Write(">")
                        __w.Write(ApplicationServices.ApplicationID.ListViewValue)
                        ' The anchor name joins PageObjName, "_row_" and RowCnt, so the third row
                        ' shown gets PageObjName followed by _row_3. It is written only when the
                        ' ApplicationID column is visible.
                        __w.Write("</div>" & vbCrLf & "<a name=""")
                        __w.Write(ApplicationServices_list.PageObjName & "_row_" & ApplicationServices_list.RowCnt)
                        __w.Write(""" id=""")
                        __w.Write(ApplicationServices_list.PageObjName & "_row_" & ApplicationServices_list.RowCnt)
                        __w.Write("""></a></td>" & vbCrLf & vbTab)
                    End If
                    If ApplicationServices.ServiceName.Visible Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td")
                        __w.Write(ApplicationServices.ServiceName.CellAttributes)
                        __w.Write(">" & vbCrLf & "<div")
                        __w.Write(ApplicationServices.ServiceName.ViewAttributes)
                        __w.Write(">")
                        __w.Write(ApplicationServices.ServiceName.ListViewValue)
                        __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                    End If
                    ApplicationServices_list.ListOptions.Render("body", "right")
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                End If
            Loop
            __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
        ' The reader is closed and disposed once the body is written. The lower pager below relies
        ' only on counts and the pager object, not on further reads.
        If ApplicationServices_list.Recordset IsNot Nothing Then
            ApplicationServices_list.Recordset.Close()
            ApplicationServices_list.Recordset.Dispose()
        End If
        ' The lower panel repeats the upper one, but only when records exist and no export is
        ' requested. It reuses the pager built in the upper panel when that pager exists.
        If ApplicationServices_list.TotalRecs > 0 Then
            If ew_Empty(ApplicationServices.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                If ApplicationServices.CurrentAction <> "gridadd" AndAlso ApplicationServices.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    If ApplicationServices_list.Pager Is Nothing Then ApplicationServices_list.Pager = New cPrevNextPager(ApplicationServices_list.StartRec, ApplicationServices_list.DisplayRecs, ApplicationServices_list.TotalRecs)
                    If ApplicationServices_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        If ApplicationServices_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ApplicationServices_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ApplicationServices_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If ApplicationServices_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ApplicationServices_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ApplicationServices_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(ApplicationServices_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If ApplicationServices_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ApplicationServices_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ApplicationServices_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If ApplicationServices_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ApplicationServices_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ApplicationServices_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(ApplicationServices_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(ApplicationServices_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(ApplicationServices_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(ApplicationServices_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        If Security.CanList Then
                            If ApplicationServices_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    If ApplicationServices_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ApplicationServices"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        If ApplicationServices_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If ApplicationServices_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If ApplicationServices_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(ApplicationServices_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
        End If
        ' Closes the outer grid table opened before the upper panel.
        __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
        ApplicationServices_list.ShowPageFooter()
        ' The startup script placeholder is written only outside export mode.
        If ew_Empty(ApplicationServices.Export) Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As ApplicationServiceslist)
        ' Code page 65001 is UTF-8, matching the UTF-8 resource blocks written during rendering.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' Registers the template under the name Content. Its build step does nothing but attach
        ' the render delegate, and one line-break literal follows as the page's only parsed child.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The string resource pointer has to be set before rendering, because
        ' WriteUTF8ResourceString reads from it. Both it and the file dependencies come from the
        ' shared fields the constructor filled.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1309114632
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Hands the request straight to the base page's processing, which drives initialization
        ' and rendering.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
