Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class CompanyApplicationServiceslist
    Inherits Global.CompanyApplicationServiceslist

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/CompanyApplicationServiceslist.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/CompanyApplicationServiceslist.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/CompanyApplicationServiceslist.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
__w.Write("" & vbCrLf & "")
If ew_Empty(CompanyApplicationServices.Export) Then
Me.WriteUTF8ResourceString(__w, 5130, 779, True)
__w.Write(ew_JsEncode2(CompanyApplicationServices.FromDate.FldErrMsg))
__w.Write(""");" & vbCrLf & "		elm = fobj.elements[""x"" + infix + ""_ToDate""];" & vbCrLf & "		if (elm && elm.type != ""hidden"" && !ew_CheckEuroDate(elm.value)) // skip hidden field" & vbCrLf & "			return ew_OnError(this, elm, """)
__w.Write(ew_JsEncode2(CompanyApplicationServices.ToDate.FldErrMsg))
Me.WriteUTF8ResourceString(__w, 5909, 535, True)
__w.Write("" & vbCrLf & "CompanyApplicationServices_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf & "")
Me.WriteUTF8ResourceString(__w, 6444, 790, True)
End If
If Not ew_Empty(CompanyApplicationServices.Export) AndAlso CompanyApplicationServices.Export = "print" Then
End If
CompanyApplicationServices_list.Recordset = CompanyApplicationServices_list.LoadRecordset()
CompanyApplicationServices_list.StartRec = 1
If CompanyApplicationServices_list.DisplayRecs <= 0 Then ' Display all records
CompanyApplicationServices_list.DisplayRecs = CompanyApplicationServices_list.TotalRecs
End If
If Not (CompanyApplicationServices.ExportAll AndAlso ew_NotEmpty(CompanyApplicationServices.Export)) Then
    CompanyApplicationServices_list.SetUpStartRec() ' Set Up Start Record Position
End If
__w.Write("" & vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
__w.Write(Language.Phrase("TblTypeTABLE"))
__w.Write(CompanyApplicationServices.TableCaption)
__w.Write("" & vbCrLf & "&nbsp;&nbsp;")
CompanyApplicationServices_list.ExportOptions.Render("body")
__w.Write("" & vbCrLf & "</p>" & vbCrLf & "")
If Security.CanSearch Then
If CompanyApplicationServices.Export = "" AndAlso CompanyApplicationServices.CurrentAction = "" Then ' Do not display search panel if exporting / action
Me.WriteUTF8ResourceString(__w, 7234, 268, True)
__w.Write(Language.Phrase("Search"))
Me.WriteUTF8ResourceString(__w, 7502, 353, True)
If gsSearchError = "" Then
    CompanyApplicationServices_list.LoadAdvancedSearch() ' Load advanced search
End If

' Render for search
CompanyApplicationServices.RowType = EW_ROWTYPE_SEARCH
CompanyApplicationServices.ResetAttrs()
CompanyApplicationServices_list.RenderRow()
__w.Write("" & vbCrLf & "<div id=""xsr_1"" class=""ewCssTableRow"">" & vbCrLf & "	<span id=""xsc_CompanyID"" class=""ewCssTableCell"">" & vbCrLf & "		<span class=""ewSearchCaption"">")
__w.Write(CompanyApplicationServices.CompanyID.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase("="))
__w.Write("<input type=""hidden"" name=""z_CompanyID"" id=""z_CompanyID"" value=""="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<select id=""x_CompanyID"" name=""x_CompanyID""")
__w.Write(CompanyApplicationServices.CompanyID.EditAttributes)
__w.Write(">" & vbCrLf & "")
emptywrk = True
If ew_IsArrayList(CompanyApplicationServices.CompanyID.EditValue) Then
alwrk = CompanyApplicationServices.CompanyID.EditValue
    For rswrkcnt As Integer = 0 To alwrk.Count - 1
        odwrk = alwrk(rswrkcnt)
        If ew_SameStr(odwrk(0), CompanyApplicationServices.CompanyID.AdvancedSearch.SearchValue) Then
            selwrk = " selected=""selected"""
            emptywrk = false
        Else
            selwrk = ""
        End If
        __w.Write("" & vbCrLf & "<option value=""")
        __w.Write(ew_HtmlEncode(odwrk(0)))
        __w.Write("""")
        __w.Write(selwrk)
        __w.Write(">" & vbCrLf & "")
        __w.Write(ew_HtmlEncode(odwrk(1)))
        __w.Write("" & vbCrLf & "</option>" & vbCrLf & "")
    Next rswrkcnt
End If
__w.Write("" & vbCrLf & "</select>" & vbCrLf & "</span>" & vbCrLf & "		</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_2"" class=""ewCssTableRow"">" & vbCrLf & "	<span id=""xsc_ApplicationID"" class=""ewCssTableCell"">" & vbCrLf & "		<span class=""ewSearchCaption"">")
__w.Write(CompanyApplicationServices.ApplicationID.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase("="))
__w.Write("<input type=""hidden"" name=""z_ApplicationID"" id=""z_ApplicationID"" value=""="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "")
CompanyApplicationServices.ApplicationID.EditAttrs("onchange") = "ew_UpdateOpt('x_ApplicationServiceID','x_ApplicationID',true);"
__w.Write("" & vbCrLf & "<select id=""x_ApplicationID"" name=""x_ApplicationID""")
__w.Write(CompanyApplicationServices.ApplicationID.EditAttributes)
__w.Write(">" & vbCrLf & "")
emptywrk = True
If ew_IsArrayList(CompanyApplicationServices.ApplicationID.EditValue) Then
alwrk = CompanyApplicationServices.ApplicationID.EditValue
    For rswrkcnt As Integer = 0 To alwrk.Count - 1
        odwrk = alwrk(rswrkcnt)
        If ew_SameStr(odwrk(0), CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue) Then
            selwrk = " selected=""selected"""
            emptywrk = false
        Else
            selwrk = ""
        End If
        __w.Write("" & vbCrLf & "<option value=""")
        __w.Write(ew_HtmlEncode(odwrk(0)))
        __w.Write("""")
        __w.Write(selwrk)
        __w.Write(">" & vbCrLf & "")
        __w.Write(ew_HtmlEncode(odwrk(1)))
        __w.Write("" & vbCrLf & "</option>" & vbCrLf & "")
    Next rswrkcnt
End If
__w.Write("" & vbCrLf & "</select>" & vbCrLf & "")
sSqlWrk = "SELECT [ApplicationID], [ApplicationName], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[Application]"
sWhereWrk = ""
If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
sSqlWrk &= " ORDER BY [ApplicationName] Asc"
sSqlWrk = cTEA.Encrypt(sSqlWrk, EW_RANDOM_KEY)
__w.Write("" & vbCrLf & "<input type=""hidden"" name=""s_x_ApplicationID"" id=""s_x_ApplicationID"" value=""")
__w.Write(sSqlWrk)
__w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_ApplicationID"" id=""lft_x_ApplicationID"" value="""">" & vbCrLf & "</span>" & vbCrLf & "		</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_3"" class=""ewCssTableRow"">" & vbCrLf & "	<span id=""xsc_ApplicationServiceID"" class=""ewCssTableCell"">" & vbCrLf & "		<span class=""ewSearchCaption"">")
__w.Write(CompanyApplicationServices.ApplicationServiceID.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase("="))
__w.Write("<input type=""hidden"" name=""z_ApplicationServiceID"" id=""z_ApplicationServiceID"" value=""="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<select id=""x_ApplicationServiceID"" name=""x_ApplicationServiceID""")
__w.Write(CompanyApplicationServices.ApplicationServiceID.EditAttributes)
__w.Write(">" & vbCrLf & "")
emptywrk = True
If ew_IsArrayList(CompanyApplicationServices.ApplicationServiceID.EditValue) Then
alwrk = CompanyApplicationServices.ApplicationServiceID.EditValue
    For rswrkcnt As Integer = 0 To alwrk.Count - 1
        odwrk = alwrk(rswrkcnt)
        If ew_SameStr(odwrk(0), CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue) Then
            selwrk = " selected=""selected"""
            emptywrk = false
        Else
            selwrk = ""
        End If
        __w.Write("" & vbCrLf & "<option value=""")
        __w.Write(ew_HtmlEncode(odwrk(0)))
        __w.Write("""")
        __w.Write(selwrk)
        __w.Write(">" & vbCrLf & "")
        __w.Write(ew_HtmlEncode(odwrk(1)))
        __w.Write("" & vbCrLf & "</option>" & vbCrLf & "")
    Next rswrkcnt
End If
__w.Write("" & vbCrLf & "</select>" & vbCrLf & "")
sSqlWrk = "SELECT [ApplicationServiceID], [ServiceName], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[ApplicationServices]"
sWhereWrk = "[ApplicationID] IN ({filter_value})"
If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk

sSqlWrk = cTEA.Encrypt(sSqlWrk, EW_RANDOM_KEY)
__w.Write("" & vbCrLf & "<input type=""hidden"" name=""s_x_ApplicationServiceID"" id=""s_x_ApplicationServiceID"" value=""")
__w.Write(sSqlWrk)
__w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_ApplicationServiceID"" id=""lft_x_ApplicationServiceID"" value=""1"">" & vbCrLf & "</span>" & vbCrLf & "		</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_4"" class=""ewCssTableRow"">" & vbCrLf & "	<span id=""xsc_FromDate"" class=""ewCssTableCell"">" & vbCrLf & "		<span class=""ewSearchCaption"">")
__w.Write(CompanyApplicationServices.FromDate.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase(">="))
__w.Write("<input type=""hidden"" name=""z_FromDate"" id=""z_FromDate"" value="">="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<input type=""text"" name=""x_FromDate"" id=""x_FromDate"" value=""")
__w.Write(CompanyApplicationServices.FromDate.EditValue)
__w.Write("""")
__w.Write(CompanyApplicationServices.FromDate.EditAttributes)
__w.Write(" />" & vbCrLf & "&nbsp;<img src=""aspximages/calendar.png"" id=""cal_x_FromDate"" name=""cal_x_FromDate"" alt=""")
__w.Write(Language.Phrase("PickDate"))
__w.Write(""" title=""")
__w.Write(Language.Phrase("PickDate"))
Me.WriteUTF8ResourceString(__w, 7855, 384, True)
If CompanyApplicationServices.FromDate.AdvancedSearch.SearchCondition <> "OR" Then Response.Write(" checked=""checked""")
__w.Write(" />")
__w.Write(Language.Phrase("AND"))
__w.Write("</label>&nbsp;<label><input type=""radio"" name=""v_FromDate"" id=""v_FromDate"" value=""OR""")
If CompanyApplicationServices.FromDate.AdvancedSearch.SearchCondition = "OR" Then Response.Write(" checked=""checked""")
__w.Write(" />")
__w.Write(Language.Phrase("OR"))
__w.Write("</label>&nbsp;</span>" & vbCrLf & "		<span class=""ewSearchOprCell"" id=""btw0_FromDate"" name=""btw0_FromDate"" >")
__w.Write(Language.Phrase("<="))
__w.Write("<input type=""hidden"" name=""w_FromDate"" id=""w_FromDate"" value=""<="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<input type=""text"" name=""y_FromDate"" id=""y_FromDate"" value=""")
__w.Write(CompanyApplicationServices.FromDate.EditValue2)
__w.Write("""")
__w.Write(CompanyApplicationServices.FromDate.EditAttributes)
__w.Write(" />" & vbCrLf & "&nbsp;<img src=""aspximages/calendar.png"" id=""cal_y_FromDate"" name=""cal_y_FromDate"" alt=""")
__w.Write(Language.Phrase("PickDate"))
__w.Write(""" title=""")
__w.Write(Language.Phrase("PickDate"))
Me.WriteUTF8ResourceString(__w, 8239, 382, True)
__w.Write(CompanyApplicationServices.ToDate.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase(">="))
__w.Write("<input type=""hidden"" name=""z_ToDate"" id=""z_ToDate"" value="">="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<input type=""text"" name=""x_ToDate"" id=""x_ToDate"" value=""")
__w.Write(CompanyApplicationServices.ToDate.EditValue)
__w.Write("""")
__w.Write(CompanyApplicationServices.ToDate.EditAttributes)
__w.Write(" />" & vbCrLf & "&nbsp;<img src=""aspximages/calendar.png"" id=""cal_x_ToDate"" name=""cal_x_ToDate"" alt=""")
__w.Write(Language.Phrase("PickDate"))
__w.Write(""" title=""")
__w.Write(Language.Phrase("PickDate"))
Me.WriteUTF8ResourceString(__w, 8621, 372, True)
If CompanyApplicationServices.ToDate.AdvancedSearch.SearchCondition <> "OR" Then Response.Write(" checked=""checked""")
__w.Write(" />")
__w.Write(Language.Phrase("AND"))
__w.Write("</label>&nbsp;<label><input type=""radio"" name=""v_ToDate"" id=""v_ToDate"" value=""OR""")
If CompanyApplicationServices.ToDate.AdvancedSearch.SearchCondition = "OR" Then Response.Write(" checked=""checked""")
__w.Write(" />")
__w.Write(Language.Phrase("OR"))
__w.Write("</label>&nbsp;</span>" & vbCrLf & "		<span class=""ewSearchOprCell"" id=""btw0_ToDate"" name=""btw0_ToDate"" >")
__w.Write(Language.Phrase("<="))
__w.Write("<input type=""hidden"" name=""w_ToDate"" id=""w_ToDate"" value=""<="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "<input type=""text"" name=""y_ToDate"" id=""y_ToDate"" value=""")
__w.Write(CompanyApplicationServices.ToDate.EditValue2)
__w.Write("""")
__w.Write(CompanyApplicationServices.ToDate.EditAttributes)
__w.Write(" />" & vbCrLf & "&nbsp;<img src=""aspximages/calendar.png"" id=""cal_y_ToDate"" name=""cal_y_ToDate"" alt=""")
__w.Write(Language.Phrase("PickDate"))
__w.Write(""" title=""")
__w.Write(Language.Phrase("PickDate"))
Me.WriteUTF8ResourceString(__w, 8993, 380, True)
__w.Write(CompanyApplicationServices.IsActive.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase("="))
__w.Write("<input type=""hidden"" name=""z_IsActive"" id=""z_IsActive"" value=""="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "")
If ew_SameStr(CompanyApplicationServices.IsActive.AdvancedSearch.SearchValue, "1") Then
    selwrk = " checked=""checked"""
Else
    selwrk = ""
End If
__w.Write("" & vbCrLf & "<input type=""checkbox"" name=""x_IsActive"" id=""x_IsActive"" value=""1""")
__w.Write(selwrk)
__w.Write(CompanyApplicationServices.IsActive.EditAttributes)
__w.Write(" />" & vbCrLf & "</span>" & vbCrLf & "		</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_7"" class=""ewCssTableRow"">" & vbCrLf & "	<span id=""xsc_IsPaid"" class=""ewCssTableCell"">" & vbCrLf & "		<span class=""ewSearchCaption"">")
__w.Write(CompanyApplicationServices.IsPaid.FldCaption)
__w.Write("</span>" & vbCrLf & "		<span class=""ewSearchOprCell"">")
__w.Write(Language.Phrase("="))
__w.Write("<input type=""hidden"" name=""z_IsPaid"" id=""z_IsPaid"" value=""="" /></span>" & vbCrLf & "		<span class=""ewSearchField"">" & vbCrLf & "")
If ew_SameStr(CompanyApplicationServices.IsPaid.AdvancedSearch.SearchValue, "1") Then
    selwrk = " checked=""checked"""
Else
    selwrk = ""
End If
__w.Write("" & vbCrLf & "<input type=""checkbox"" name=""x_IsPaid"" id=""x_IsPaid"" value=""1""")
__w.Write(selwrk)
__w.Write(CompanyApplicationServices.IsPaid.EditAttributes)
__w.Write(" />" & vbCrLf & "</span>" & vbCrLf & "		</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_8"" class=""ewCssTableRow"">" & vbCrLf & "			<input type=""Submit"" name=""Submit"" id=""Submit"" value=""")
__w.Write(ew_BtnCaption(Language.Phrase("QuickSearchBtn")))
__w.Write(""" />&nbsp;" & vbCrLf & "			<a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("cmd=reset"">")
__w.Write(Language.Phrase("ShowAll"))
__w.Write("</a>&nbsp;" & vbCrLf & "			")
If CompanyApplicationServices_list.SearchWhere <> "" AndAlso CompanyApplicationServices_list.TotalRecs > 0 Then
__w.Write("" & vbCrLf & "			<a href=""javascript:void(0);"" onclick=""ew_ToggleHighlight(CompanyApplicationServices_list, this, '")
__w.Write(CompanyApplicationServices.HighlightName)
__w.Write("');"">")
__w.Write(Language.Phrase("HideHighlight"))
__w.Write("</a>" & vbCrLf & "			")
End If
__w.Write("" & vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf & "</div>" & vbCrLf & "")
End If
End If
Call CompanyApplicationServices_list.ShowPageHeader
Call CompanyApplicationServices_list.ShowMessage()
__w.Write("" & vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "")
If ew_Empty(CompanyApplicationServices.Export) Then
__w.Write("" & vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf & "")
If CompanyApplicationServices.CurrentAction <> "gridadd" AndAlso CompanyApplicationServices.CurrentAction <> "gridedit" Then
__w.Write("" & vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & "	<tr>" & vbCrLf & "		<td>" & vbCrLf & "")
If CompanyApplicationServices_list.Pager Is Nothing Then
    CompanyApplicationServices_list.Pager = New cPrevNextPager(CompanyApplicationServices_list.StartRec, CompanyApplicationServices_list.DisplayRecs, CompanyApplicationServices_list.TotalRecs)
End If
If CompanyApplicationServices_list.Pager.RecordCount > 0 Then
__w.Write("" & vbCrLf & "	<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
__w.Write(Language.Phrase("Page"))
__w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.FirstButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.FirstButton.Start)
__w.Write("""><img src=""aspximages/first.gif"" alt=""")
__w.Write(Language.Phrase("PagerFirst"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/firstdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerFirst"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--previous page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.PrevButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.PrevButton.Start)
__w.Write("""><img src=""aspximages/prev.gif"" alt=""")
__w.Write(Language.Phrase("PagerPrevious"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/prevdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerPrevious"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--current page number-->" & vbCrLf & "	<td><input type=""text"" name=""")
__w.Write(EW_PAGE_NO)
__w.Write(""" id=""")
__w.Write(EW_PAGE_NO)
__w.Write(""" value=""")
__w.Write(CompanyApplicationServices_list.Pager.CurrentPage)
__w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.NextButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.NextButton.Start)
__w.Write("""><img src=""aspximages/next.gif"" alt=""")
__w.Write(Language.Phrase("PagerNext"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/nextdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerNext"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--last page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.LastButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.LastButton.Start)
__w.Write("""><img src=""aspximages/last.gif"" alt=""")
__w.Write(Language.Phrase("PagerLast"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>	" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/lastdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerLast"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "	<td><span class=""aspnetmaker"">&nbsp;")
__w.Write(Language.Phrase("Of"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.PageCount)
__w.Write("</span></td>" & vbCrLf & "	</tr></table>" & vbCrLf & "	</td>	" & vbCrLf & "	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & "	<td>" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("Record"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.FromIndex)
__w.Write("&nbsp;")
__w.Write(Language.Phrase("To"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.ToIndex)
__w.Write("&nbsp;")
__w.Write(Language.Phrase("Of"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.RecordCount)
__w.Write("</span>" & vbCrLf & "")
Else
If Security.CanList Then
  If CompanyApplicationServices_list.SearchWhere = "0=101" Then
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("EnterSearchCriteria"))
__w.Write("</span>" & vbCrLf & "	")
  Else
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("NoRecord"))
__w.Write("</span>" & vbCrLf & "	")
  End If
Else
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("NoPermission"))
__w.Write("</span>" & vbCrLf & "	")
End If
End If
__w.Write("" & vbCrLf & "		</td>" & vbCrLf & "")
If CompanyApplicationServices_list.TotalRecs > 0 Then
__w.Write("" & vbCrLf & "		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & "		<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
__w.Write(Language.Phrase("RecordsPerPage"))
__w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""CompanyApplicationServices"" />" & vbCrLf & "<select name=""")
__w.Write(EW_TABLE_REC_PER_PAGE)
__w.Write(""" id=""")
__w.Write(EW_TABLE_REC_PER_PAGE)
__w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
If CompanyApplicationServices_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
__w.Write(">20</option>" & vbCrLf & "<option value=""50""")
If CompanyApplicationServices_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
__w.Write(">50</option>" & vbCrLf & "<option value=""100""")
If CompanyApplicationServices_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
__w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & "		</td>" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "	</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf & "")
If Security.CanAdd Then
__w.Write("" & vbCrLf & "<a class=""ewGridLink"" href=""")
__w.Write(CompanyApplicationServices_list.AddUrl)
__w.Write(""">")
__w.Write(Language.Phrase("AddLink"))
__w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "")
If CompanyApplicationServices_Archive.DetailAdd AndAlso Security.AllowAdd("CompanyApplicationServices_Archive") Then
__w.Write("" & vbCrLf & "<a class=""ewGridLink"" href=""")
__w.Write(CompanyApplicationServices.AddUrl & "?showdetail=CompanyApplicationServices_Archive")
__w.Write(""">")
__w.Write(Language.Phrase("AddLink"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices.TableCaption)
__w.Write("/")
__w.Write(CompanyApplicationServices_Archive.TableCaption)
__w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "")
End If
End If
__w.Write("" & vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf & "")
End If
Me.WriteUTF8ResourceString(__w, 9373, 260, True)
If CompanyApplicationServices_list.TotalRecs > 0 Then
__w.Write("" & vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf & "")
__w.Write(CompanyApplicationServices.TableCustomInnerHtml)
__w.Write("" & vbCrLf & "<thead><!-- Table header -->" & vbCrLf & "	<tr class=""ewTableHeader"">" & vbCrLf & "")
Call CompanyApplicationServices_list.RenderListOptions()

' Render list options (header, left)
CompanyApplicationServices_list.ListOptions.Render("header", "left")
If CompanyApplicationServices.CompanyID.Visible Then ' CompanyID
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.CompanyID) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.CompanyID.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.CompanyID))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.CompanyID.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.CompanyID.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.CompanyID.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.ApplicationID.Visible Then ' ApplicationID
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.ApplicationID) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.ApplicationID.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.ApplicationID))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.ApplicationID.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.ApplicationID.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.ApplicationID.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.ApplicationServiceID.Visible Then ' ApplicationServiceID
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.ApplicationServiceID) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.ApplicationServiceID.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.ApplicationServiceID))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.ApplicationServiceID.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.ApplicationServiceID.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.ApplicationServiceID.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.FromDate.Visible Then ' FromDate
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.FromDate) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.FromDate.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.FromDate))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.FromDate.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.FromDate.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.FromDate.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.ToDate.Visible Then ' ToDate
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.ToDate) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.ToDate.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.ToDate))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.ToDate.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.ToDate.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.ToDate.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.IsActive.Visible Then ' IsActive
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.IsActive) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.IsActive.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.IsActive))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.IsActive.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.IsActive.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.IsActive.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.IsPaid.Visible Then ' IsPaid
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.IsPaid) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.IsPaid.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.IsPaid))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.IsPaid.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.IsPaid.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.IsPaid.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If
If CompanyApplicationServices.zEmail.Visible Then ' Email
		If CompanyApplicationServices.SortUrl(CompanyApplicationServices.zEmail) = "" Then
__w.Write("" & vbCrLf & "		<td>")
__w.Write(CompanyApplicationServices.zEmail.FldCaption)
__w.Write("</td>" & vbCrLf & "	")
	Else
__w.Write("" & vbCrLf & "		<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
__w.Write(CompanyApplicationServices.SortUrl(CompanyApplicationServices.zEmail))
__w.Write("',1);"">" & vbCrLf & "			<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
__w.Write(CompanyApplicationServices.zEmail.FldCaption)
__w.Write("</td><td style=""width: 10px;"">")
If CompanyApplicationServices.zEmail.Sort = "ASC" Then
__w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
ElseIf CompanyApplicationServices.zEmail.Sort = "DESC" Then
__w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
End If
__w.Write("</td></tr></thead></table>" & vbCrLf & "		</div></td>" & vbCrLf & "	")
		End If
End If

' Render list options (header, right)
CompanyApplicationServices_list.ListOptions.Render("header", "right")
__w.Write("" & vbCrLf & "	</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf & "")

' Render rows
If CompanyApplicationServices.ExportAll AndAlso ew_NotEmpty(CompanyApplicationServices.Export) Then
    CompanyApplicationServices_list.StopRec = CompanyApplicationServices_list.TotalRecs
Else

    ' Set the last record to display
    If CompanyApplicationServices_list.TotalRecs > CompanyApplicationServices_list.StartRec + CompanyApplicationServices_list.DisplayRecs - 1 Then
        CompanyApplicationServices_list.StopRec = CompanyApplicationServices_list.StartRec + CompanyApplicationServices_list.DisplayRecs - 1
    Else
        CompanyApplicationServices_list.StopRec = CompanyApplicationServices_list.TotalRecs
    End If
End If
Dim iPos As Integer
If Not CompanyApplicationServices_list.Recordset Is Nothing AndAlso CompanyApplicationServices_list.Recordset.HasRows Then
    For iPos = 1 To CompanyApplicationServices_list.StartRec - 1
        If CompanyApplicationServices_list.Recordset.Read Then
            CompanyApplicationServices_list.RecCnt += 1
        End If
    Next iPos
ElseIf (Not CompanyApplicationServices.AllowAddDeleteRow) AndAlso CompanyApplicationServices_list.StopRec = 0 Then
    CompanyApplicationServices_list.StopRec = CompanyApplicationServices.GridAddRowCount
End If

' Initialize aggregate
CompanyApplicationServices.RowType = EW_ROWTYPE_AGGREGATEINIT
CompanyApplicationServices.ResetAttrs()
CompanyApplicationServices_list.RenderRow()
CompanyApplicationServices_list.RowCnt = 0
Dim bEof As Boolean = False
Do While CompanyApplicationServices_list.RecCnt < CompanyApplicationServices_list.StopRec
    If CompanyApplicationServices.CurrentAction <> "gridadd" AndAlso Not bEof Then
        bEof = Not CompanyApplicationServices_list.Recordset.Read
    End If
    CompanyApplicationServices_list.RecCnt += 1
    If CompanyApplicationServices_list.RecCnt >= CompanyApplicationServices_list.StartRec Then
        CompanyApplicationServices_list.RowCnt += 1

        ' Set up key count
        CompanyApplicationServices_list.KeyCount = ew_ConvertToInt(CompanyApplicationServices_list.RowIndex)

        ' Init row class and style
        CompanyApplicationServices.ResetAttrs()
        CompanyApplicationServices.CssClass = ""
        If CompanyApplicationServices.CurrentAction = "gridadd" Then
        Else
            CompanyApplicationServices_list.LoadRowValues(CompanyApplicationServices_list.Recordset) ' Load row values
        End If

        ' Render row
        CompanyApplicationServices.RowType = EW_ROWTYPE_VIEW ' Render view
        ew_SetAttr(CompanyApplicationServices.RowAttrs, New String(,) _
            { {"onmouseover", "ew_MouseOver(event, this);"}, _
                {"onmouseout", "ew_MouseOut(event, this);"}, _
                {"onclick", "ew_Click(event, this);"} })
        CompanyApplicationServices_list.RenderRow()
        CompanyApplicationServices_list.RenderListOptions()
__w.Write("" & vbCrLf & "	<tr")
__w.Write(CompanyApplicationServices.RowAttributes)
__w.Write(">" & vbCrLf & "")

        ' Render list options (body, left)
        CompanyApplicationServices_list.ListOptions.Render("body", "left")
If CompanyApplicationServices.CompanyID.Visible Then ' CompanyID
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.CompanyID.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.CompanyID.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.CompanyID.ListViewValue)
__w.Write("</div>" & vbCrLf & "<a name=""")
__w.Write(CompanyApplicationServices_list.PageObjName & "_row_" & CompanyApplicationServices_list.RowCnt)
__w.Write(""" id=""")
__w.Write(CompanyApplicationServices_list.PageObjName & "_row_" & CompanyApplicationServices_list.RowCnt)
__w.Write("""></a></td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.ApplicationID.Visible Then ' ApplicationID
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.ApplicationID.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.ApplicationID.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.ApplicationID.ListViewValue)
__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.ApplicationServiceID.Visible Then ' ApplicationServiceID
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.ApplicationServiceID.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.ApplicationServiceID.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.ApplicationServiceID.ListViewValue)
__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.FromDate.Visible Then ' FromDate
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.FromDate.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.FromDate.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.FromDate.ListViewValue)
__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.ToDate.Visible Then ' ToDate
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.ToDate.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.ToDate.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.ToDate.ListViewValue)
__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.IsActive.Visible Then ' IsActive
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.IsActive.CellAttributes)
__w.Write(">" & vbCrLf & "")
If Convert.ToString(CompanyApplicationServices.IsActive.CurrentValue) = "1" Then
__w.Write("" & vbCrLf & "<input type=""checkbox"" value=""")
__w.Write(CompanyApplicationServices.IsActive.ListViewValue)
__w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf & "")
Else
__w.Write("" & vbCrLf & "<input type=""checkbox"" value=""")
__w.Write(CompanyApplicationServices.IsActive.ListViewValue)
__w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.IsPaid.Visible Then ' IsPaid
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.IsPaid.CellAttributes)
__w.Write(">" & vbCrLf & "")
If Convert.ToString(CompanyApplicationServices.IsPaid.CurrentValue) = "1" Then
__w.Write("" & vbCrLf & "<input type=""checkbox"" value=""")
__w.Write(CompanyApplicationServices.IsPaid.ListViewValue)
__w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf & "")
Else
__w.Write("" & vbCrLf & "<input type=""checkbox"" value=""")
__w.Write(CompanyApplicationServices.IsPaid.ListViewValue)
__w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "</td>" & vbCrLf & "	")
End If
If CompanyApplicationServices.zEmail.Visible Then ' Email
__w.Write("" & vbCrLf & "		<td")
__w.Write(CompanyApplicationServices.zEmail.CellAttributes)
__w.Write(">" & vbCrLf & "<div")
__w.Write(CompanyApplicationServices.zEmail.ViewAttributes)
__w.Write(">")
__w.Write(CompanyApplicationServices.zEmail.ListViewValue)
__w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & "	")
End If

        ' Render list options (body, right)
        CompanyApplicationServices_list.ListOptions.Render("body", "right")
__w.Write("" & vbCrLf & "	</tr>" & vbCrLf & "")

    End If
Loop
__w.Write("" & vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "")
End If ' End If Grid
__w.Write("" & vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf & "")
If Not (CompanyApplicationServices_list.Recordset Is Nothing) Then
    CompanyApplicationServices_list.Recordset.Close()
    CompanyApplicationServices_list.Recordset.Dispose()
End If
If CompanyApplicationServices_list.TotalRecs > 0 Then
If ew_Empty(CompanyApplicationServices.Export) Then
__w.Write("" & vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf & "")
If CompanyApplicationServices.CurrentAction <> "gridadd" AndAlso CompanyApplicationServices.CurrentAction <> "gridedit" Then
__w.Write("" & vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & "	<tr>" & vbCrLf & "		<td>" & vbCrLf & "")
If CompanyApplicationServices_list.Pager Is Nothing Then
    CompanyApplicationServices_list.Pager = New cPrevNextPager(CompanyApplicationServices_list.StartRec, CompanyApplicationServices_list.DisplayRecs, CompanyApplicationServices_list.TotalRecs)
End If
If CompanyApplicationServices_list.Pager.RecordCount > 0 Then
__w.Write("" & vbCrLf & "	<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
__w.Write(Language.Phrase("Page"))
__w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.FirstButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.FirstButton.Start)
__w.Write("""><img src=""aspximages/first.gif"" alt=""")
__w.Write(Language.Phrase("PagerFirst"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/firstdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerFirst"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--previous page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.PrevButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.PrevButton.Start)
__w.Write("""><img src=""aspximages/prev.gif"" alt=""")
__w.Write(Language.Phrase("PagerPrevious"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/prevdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerPrevious"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--current page number-->" & vbCrLf & "	<td><input type=""text"" name=""")
__w.Write(EW_PAGE_NO)
__w.Write(""" id=""")
__w.Write(EW_PAGE_NO)
__w.Write(""" value=""")
__w.Write(CompanyApplicationServices_list.Pager.CurrentPage)
__w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.NextButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.NextButton.Start)
__w.Write("""><img src=""aspximages/next.gif"" alt=""")
__w.Write(Language.Phrase("PagerNext"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/nextdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerNext"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "<!--last page button-->" & vbCrLf & "	")
If CompanyApplicationServices_list.Pager.LastButton.Enabled Then
__w.Write("" & vbCrLf & "	<td><a href=""")
__w.Write(CompanyApplicationServices_list.PageUrl)
__w.Write("start=")
__w.Write(CompanyApplicationServices_list.Pager.LastButton.Start)
__w.Write("""><img src=""aspximages/last.gif"" alt=""")
__w.Write(Language.Phrase("PagerLast"))
__w.Write(""" width=""16"" height=""16"" border=""0""></a></td>	" & vbCrLf & "	")
Else
__w.Write("" & vbCrLf & "	<td><img src=""aspximages/lastdisab.gif"" alt=""")
__w.Write(Language.Phrase("PagerLast"))
__w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & "	")
End If
__w.Write("" & vbCrLf & "	<td><span class=""aspnetmaker"">&nbsp;")
__w.Write(Language.Phrase("Of"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.PageCount)
__w.Write("</span></td>" & vbCrLf & "	</tr></table>" & vbCrLf & "	</td>	" & vbCrLf & "	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & "	<td>" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("Record"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.FromIndex)
__w.Write("&nbsp;")
__w.Write(Language.Phrase("To"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.ToIndex)
__w.Write("&nbsp;")
__w.Write(Language.Phrase("Of"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices_list.Pager.RecordCount)
__w.Write("</span>" & vbCrLf & "")
Else
If Security.CanList Then
  If CompanyApplicationServices_list.SearchWhere = "0=101" Then
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("EnterSearchCriteria"))
__w.Write("</span>" & vbCrLf & "	")
  Else
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("NoRecord"))
__w.Write("</span>" & vbCrLf & "	")
  End If
Else
__w.Write("" & vbCrLf & "	<span class=""aspnetmaker"">")
__w.Write(Language.Phrase("NoPermission"))
__w.Write("</span>" & vbCrLf & "	")
End If
End If
__w.Write("" & vbCrLf & "		</td>" & vbCrLf & "")
If CompanyApplicationServices_list.TotalRecs > 0 Then
__w.Write("" & vbCrLf & "		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & "		<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
__w.Write(Language.Phrase("RecordsPerPage"))
__w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""CompanyApplicationServices"" />" & vbCrLf & "<select name=""")
__w.Write(EW_TABLE_REC_PER_PAGE)
__w.Write(""" id=""")
__w.Write(EW_TABLE_REC_PER_PAGE)
__w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
If CompanyApplicationServices_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
__w.Write(">20</option>" & vbCrLf & "<option value=""50""")
If CompanyApplicationServices_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
__w.Write(">50</option>" & vbCrLf & "<option value=""100""")
If CompanyApplicationServices_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
__w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & "		</td>" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "	</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf & "")
End If
__w.Write("" & vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf & "")
If Security.CanAdd Then
__w.Write("" & vbCrLf & "<a class=""ewGridLink"" href=""")
__w.Write(CompanyApplicationServices_list.AddUrl)
__w.Write(""">")
__w.Write(Language.Phrase("AddLink"))
__w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "")
If CompanyApplicationServices_Archive.DetailAdd AndAlso Security.AllowAdd("CompanyApplicationServices_Archive") Then
__w.Write("" & vbCrLf & "<a class=""ewGridLink"" href=""")
__w.Write(CompanyApplicationServices.AddUrl & "?showdetail=CompanyApplicationServices_Archive")
__w.Write(""">")
__w.Write(Language.Phrase("AddLink"))
__w.Write("&nbsp;")
__w.Write(CompanyApplicationServices.TableCaption)
__w.Write("/")
__w.Write(CompanyApplicationServices_Archive.TableCaption)
__w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "")
End If
End If
__w.Write("" & vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf & "")
End If
End If
__w.Write("" & vbCrLf & "</td></tr></table>" & vbCrLf & "")
If CompanyApplicationServices.Export = "" AndAlso CompanyApplicationServices.CurrentAction = "" Then
__w.Write("" & vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "ew_UpdateOpts([['x_ApplicationServiceID','x_ApplicationID',false],['x_ApplicationID','x_ApplicationID',false]]);" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf & "")
End If
Call CompanyApplicationServices_list.ShowPageFooter()
If ew_Empty(CompanyApplicationServices.Export) Then
__w.Write("" & vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf & "")
End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As ASP.CompanyApplicationServiceslist)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim __parser As System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("" & vbCrLf & ""))
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1669297088
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
