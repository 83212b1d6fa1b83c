' Code-behind for the ApplicationServices list page: it checks the user's permissions, reads
' paging, sorting and export settings from the query string and session, builds the record filter,
' loads rows and renders each one with lookups and action links. The outer page's Page_Load builds
' a cApplicationServices_list, runs Page_Init for security and options, and then runs Page_Main
' for paging, sorting and filters. Page_Unload disposes it, which closes the connection. The table
' objects live on the parent page and the inner class reaches them through properties. Paging and
' sort state is written back to the table object, keyed as session data, so it lasts across
' requests.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class ApplicationServiceslist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Page object for the current request; it is created in Page_Load and disposed in Page_Unload.
    ''' </summary>
    Public ApplicationServices_list As cApplicationServices_list

    '
    '  Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The page object must exist before Page_Init, because its constructor creates the shared
        ' language, table and connection objects that the later steps use.
        ApplicationServices_list = New cApplicationServices_list(Me)
        ' CurrentPage is set before Page_Init so that anything running during init can reach this
        ' page object.
        CurrentPage = ApplicationServices_list

        ' Page init
        ApplicationServices_list.Page_Init()

        ' Buffer output
        Response.Buffer = True

        ' Headers are written after Page_Init has read the export type into gsExport and
        ' gsExportFile, because the header code reads them.
        ew_Header(False)

        ' Page main processing
        ApplicationServices_list.Page_Main()
    End Sub

    '
    '  Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs)
        ' The page object is only tested for Nothing here; Dispose runs Page_Terminate with an
        ' empty URL, which closes the connection and table objects without redirecting.
        If (ApplicationServices_list IsNot Nothing) Then
            ApplicationServices_list.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cApplicationServices_list
        Inherits AspNetMakerPage
        Implements IDisposable

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The parent page is stored first because the ApplicationServices and Users properties
            ' below read and write through ParentPage.
            m_ParentPage = APage ' Parent page
            m_Page = Me
            m_PageID = "list" ' Page ID
            m_PageObjName = "ApplicationServices_list" ' Page object name
            m_PageObjTypeName = "cApplicationServices_list" ' Page object type name

            ' Language object
            If Language Is Nothing Then
                ' Language, table and connection objects are created only when not yet present, so
                ' objects already made for this request are reused.
                Language = New cLanguage(Me)
            End If

            ' Table object (ApplicationServices)
            If ApplicationServices Is Nothing Then
                ApplicationServices = New cApplicationServices(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If
            ' The table name is the key passed to LoadCurrentUserLevel when Page_Init loads
            ' permissions.
            m_TableName = "ApplicationServices"

            ' Initialize table object
            m_Table = ApplicationServices
            ' CurrentTable is set to the same object as m_Table so that shared helpers working on
            ' the current table use this list's table.
            CurrentTable = ApplicationServices

            ' Start up export
            ExportPrintUrl = PageUrl & "export=print"
            ' PageUrl already ends in "?" or "&", so each export link is just the export type
            ' appended. With the token on, this gives e.g. "<page>?t=<TableVar>&export=excel".
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"
            ' Add, multi-delete and multi-update go to separate pages, while inline add and grid
            ' add/edit come back to this page with an "a" action.
            AddUrl = "ApplicationServicesadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "ApplicationServicesdelete.aspx"
            MultiUpdateUrl = "ApplicationServicesupdate.aspx"

            ' Connect to database
            If Conn Is Nothing Then
                Conn = New cConnection
            End If

            ' List options
            ListOptions = New cListOptions

            ' Export options
            ExportOptions = New cListOptions
            ' Export links are wrapped in span tags and separated by two non-breaking spaces when
            ' rendered.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()
            ' Security
            Security = New cAdvancedSecurity(Me)
            ' A saved login is tried only when the user is not yet logged in. If that also fails,
            ' the current URL is saved so login can return here.
            If (Not Security.IsLoggedIn()) Then Security.AutoLogin()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                ' Page_Terminate with a URL ends in Response.Redirect, which by default ends the
                ' response, so the code below does not run for a user who is not logged in.
                Call Page_Terminate("login.aspx")
            End If

            ' Load Table level settings
            Security.TablePermission_Loading()
            ' Table permissions are loaded between the Loading and Loaded hooks, and the login and
            ' CanList checks are then repeated on the result.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If
            ' A user who is logged in but lacks list permission is also sent to login.aspx.
            If (Not Security.CanList) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If

            ' Load user ID
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, but both hooks still run.
            If (Security.IsLoggedIn()) Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If (ew_Get("export") <> "") Then
                ' A query-string export type wins over a posted one. Only when neither is present
                ' is the current URL saved as the return target for later exports.
                ApplicationServices.Export = ew_Get("export")
            ElseIf (ew_Post("exporttype") <> "") Then
                ApplicationServices.Export = ew_Post("exporttype")
            Else
                ApplicationServices.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = ApplicationServices.Export ' Get export parameter, used in header
            gsExportFile = ApplicationServices.TableVar ' Get export file, used in header

            ' Get grid add count
            Dim gridaddcnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            ' Only a positive gridaddcnt changes the grid add row count. Zero, negative or
            ' non-numeric input leaves the table's own value as it is.
            If gridaddcnt > 0 Then
                ApplicationServices.GridAddRowCount = gridaddcnt
            End If

            ' Set up list options
            SetupListOptions()

            ' Set up export options
            SetupExportOptions()

            ' Call Page_Loading event
            ParentPage.Page_Loading()

            ' Call Page Load event
            Call Page_Load()
        End Sub

        '
        ' Class terminate
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' An empty URL makes Page_Terminate clean up without redirecting.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            ' Page_Redirecting receives the URL by reference, so it can change or clear the
            ' redirect target before it is used.
            Call Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()

            ' Clean up disposables
            ApplicationServices.Dispose()
            ' The connection and table objects are disposed before any redirect, so nothing may
            ' use them after Page_Terminate returns.
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Output buffered so far is cleared so only the redirect goes to the browser.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page main processing
        '
        Public Sub Page_Main()
            ' Set up Page variables
            DisplayRecs = 20
            ' The defaults are 20 rows per page and 10 page links; DisplayRecs is overwritten
            ' below from the saved records-per-page.
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String = ""

            ' Clear master/detail filters
            DbMasterFilter = ""
            ' Both filters are reset each request, so no master/detail filter is carried over from
            ' an earlier request.
            DbDetailFilter = ""

            ' Validate request
            If (IsPageRequest()) Then

                ' Set up records per page
                SetUpDisplayRecs()

                ' Handle reset command
                ResetCmd()

                ' Hide list options
                If (ew_NotEmpty(ApplicationServices.Export) OrElse ApplicationServices.CurrentAction = "gridadd" OrElse ApplicationServices.CurrentAction = "gridedit") Then
                    ' In export or grid add/edit mode the per-row links and export links are
                    ' hidden, so neither appears in the output.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If (ApplicationServices.RecordsPerPage = -1 OrElse ApplicationServices.RecordsPerPage > 0) Then
                ' -1 means show all records and any positive value is a page size; 0 or any other
                ' value falls back to 20. For example, RecPerPage=0 is saved as 0 and then shown
                ' as 20 per page.
                DisplayRecs = ApplicationServices.RecordsPerPage
            Else
                DisplayRecs = 20
            End If

            ' Load sorting order
            LoadSortOrder()
            sFilter = ""
            If (Not Security.CanList) Then
                ' The filter "(0=1)" matches no row, so a user without list permission gets an
                ' empty list even if the Page_Init redirect did not happen.
                sFilter = "(0=1)" ' Filter all records
            End If

            ' Add detail filter
            ew_AddFilter(sFilter, DbDetailFilter)

            ' Add search criteria
            ew_AddFilter(sFilter, SearchWhere)

            ' Save session
            ApplicationServices.SessionWhere = sFilter
            ' The combined filter is kept as the session WHERE clause, and CurrentFilter is
            ' cleared so a key filter from earlier use does not leak into the list query.
            ApplicationServices.CurrentFilter = ""
        End Sub

        '
        ' Set up display records per page
        '
        Public Sub SetUpDisplayRecs()
            ' Nothing changes unless RecPerPage is present in the query string.
            Dim sWrk As String = ew_Get("RecPerPage")
            ' "50" gives 50 rows, "all" (any case) gives -1 for all rows, and any other text gives
            ' 20. A new page size always returns to the first record.
            If (sWrk <> "") Then
                If (IsNumeric(sWrk)) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If (ew_SameText(sWrk, "all")) Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20
                    End If
                End If
                ApplicationServices.RecordsPerPage = DisplayRecs ' Save to Session
                StartRec = 1 ' Reset start record counter
                ApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up sorting order
        '
        Public Sub SetUpSortOrder()
            ' A new sort is applied only when "order" is present. Both sortable fields go through
            ' UpdateSort, and paging restarts at record 1 so the first page of the new order is
            ' shown.
            If (ew_Get("order") <> "") Then
                ApplicationServices.CurrentOrder = ew_Get("order")
                ApplicationServices.CurrentOrderType = ew_Get("ordertype")
                ApplicationServices.UpdateSort(ApplicationServices.ApplicationID)
                ApplicationServices.UpdateSort(ApplicationServices.ServiceName)
                ApplicationServices.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Load sorting order
        '
        Public Sub LoadSortOrder()
            ' The saved order is kept if there is one. Otherwise the table's default ORDER BY is
            ' saved and both sortable fields are marked ascending so the headers match the
            ' default.
            Dim sOrderBy As String = ApplicationServices.SessionOrderBy
            If (sOrderBy = "" AndAlso ApplicationServices.SqlOrderBy <> "") Then
                sOrderBy = ApplicationServices.SqlOrderBy
                ApplicationServices.SessionOrderBy = sOrderBy
                ApplicationServices.ApplicationID.Sort = "ASC"
                ApplicationServices.ServiceName.Sort = "ASC"
            End If
        End Sub

        '
        ' Reset command
        '
        Public Sub ResetCmd()

            ' Check if reset command
            If (ew_Get("cmd") <> "") Then
                ' Any cmd value resets paging to record 1, but only "resetsort" (any case) also
                ' clears the saved order and both field sort markers.
                Dim sCmd As String = ew_Get("cmd")

                If (ew_SameText(sCmd, "resetsort")) Then
                    ' Reset sorting order
                    Dim sOrderBy As String = ""
                    ApplicationServices.SessionOrderBy = sOrderBy
                    ApplicationServices.ApplicationID.Sort = ""
                    ApplicationServices.ServiceName.Sort = ""
                End If

                StartRec = 1 ' Reset start record counter
                ApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up list options
        '
        Public Sub SetupListOptions()
            ' View, edit and delete columns are added in this order, and each is visible only if
            ' the user has the matching permission.
            Dim oListOpt As cListOption

            ' "view"
            oListOpt = ListOptions.Add("view")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanView
            oListOpt.OnLeft = False

            ' "edit"
            oListOpt = ListOptions.Add("edit")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanEdit
            oListOpt.OnLeft = False

            ' "delete"
            oListOpt = ListOptions.Add("delete")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Security.CanDelete
            oListOpt.OnLeft = False

            ' Set up custom list options
            Call ListOptions_Load()
        End Sub

        '
        ' Render list options
        '
        Public Sub RenderListOptions()
            ' Default option settings are loaded per row before bodies are filled. The links use
            ' ViewUrl, EditUrl and DeleteUrl, which RenderRow sets, so RenderRow must run for the
            ' row first or the links point at the previous row.
            ListOptions.LoadDefault()

            ' "view"
            Dim oListOpt As cListOption
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                oListOpt = ListOptions.GetItem("view")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                oListOpt = ListOptions.GetItem("edit")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                oListOpt = ListOptions.GetItem("delete")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' Set up custom list options
            RenderListOptionsExt()

            ' Call ListOptions_Rendered event
            Call ListOptions_Rendered()
        End Sub

        '
        ' Render list options (extended codes)
        '
        Public Sub RenderListOptionsExt()
        End Sub

        '
        ' Set up starting record parameters
        '
        Public Sub SetUpStartRec()
            ' With DisplayRecs of 0 no start record is computed, which also avoids dividing by
            ' zero in the paging math below.
            If (DisplayRecs = 0) Then
                Return
            End If
            If (IsPageRequest()) Then ' Validate request
                ' An explicit "start" record wins over "pageno". A page number becomes its first
                ' record: with 20 per page, pageno 3 gives (3-1)*20+1 = 41.
                If (ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start"))) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    ApplicationServices.StartRecordNumber = StartRec
                ElseIf (ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno"))) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    ' The page start is clamped to the start of the last page. With 45 records and
                    ' 20 per page the last page starts at ((45-1)\20)*20+1 = 41, so pageno 5
                    ' (record 81) becomes 41.
                    If (StartRec <= 0) Then
                        StartRec = 1
                    ElseIf (StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1) Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    ApplicationServices.StartRecordNumber = StartRec
                End If
            End If

            ' Check if correct start record counter
            StartRec = ApplicationServices.StartRecordNumber
            ' The saved start record is always checked again, whether it came from the request or
            ' from the session.
            If (StartRec <= 0) Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                ApplicationServices.StartRecordNumber = StartRec
            ElseIf (StartRec > TotalRecs) Then ' Avoid starting record > total records
                ' Past the end, paging moves to the last page's first record. With no records,
                ' (0-1)\20 truncates to 0, so the start becomes 1.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                ApplicationServices.StartRecordNumber = StartRec
            ElseIf ((StartRec - 1) Mod DisplayRecs <> 0) Then
                ' A start that is not on a page boundary is moved back to one: start 27 with 20
                ' per page becomes ((27-1)\20)*20+1 = 21. With -1 (all), Mod -1 is always 0, so no
                ' change is made.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                ApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load recordset
        '
        Public Function LoadRecordset() As SqlDataReader
            ' The Recordset_Selecting hook may change the filter by reference, and the changed
            ' filter is stored back before the list SQL is read.
            Dim sFilter As String = ApplicationServices.CurrentFilter

            ' Call Recordset Selecting event
            ApplicationServices.Recordset_Selecting(sFilter)
            ApplicationServices.CurrentFilter = sFilter

            ' Load list page SQL
            Dim sSql As String = ApplicationServices.ListSQL

            ' Load recordset
            TotalRecs = -1

            ' Get total count from sql directly
            Try
                ' The total is first taken from a count query. If that query throws, TotalRecs
                ' stays -1 and the rows are counted instead.
                Dim sCntSql As String = ApplicationServices.SelectCountSQL
                TotalRecs = Conn.ExecuteScalar(sCntSql)
            Catch
                TotalRecs = -1
            End Try
            Dim dr As SqlDataReader = Conn.GetDataReader(sSql)
            ' Counting reads the reader through to the end. Because the reader is forward-only, it
            ' is closed and the query is run again so the caller gets a reader at the first row.
            ' If the count query failed and there are no rows, TotalRecs stays -1.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                While dr.Read
                    TotalRecs += 1
                End While
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            ApplicationServices.Recordset_Selected(dr)
            ' The reader is returned open; the caller owns it and must read and close it.
            Return dr
        End Function

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' Loads the single record matching the current key filter into the field values. It
            ' returns False when no row matches or the query throws, and True only after
            ' LoadRowValues has run.
            Dim dr As SqlDataReader = Nothing
            Dim sFilter As String = ApplicationServices.KeyFilter

            ' Call Row Selecting event
            ApplicationServices.Row_Selecting(sFilter)

            ' Load sql based on filter
            ApplicationServices.CurrentFilter = sFilter
            Dim sSql As String = ApplicationServices.SQL
            Try
                ' The temporary reader is closed in Finally, so it is also released on the early
                ' False returns.
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read() Then
                    Return False
                End If
                LoadRowValues(dr) ' Load row values
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return True
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader is ignored, so the field values keep what they held before.
            If dr Is Nothing Then
                Exit Sub
            End If

            ' Get the field contents
            Dim row As OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            ApplicationServices.Row_Selected(row)
            ApplicationServices.ApplicationServiceID.DbValue = row("ApplicationServiceID")
            ApplicationServices.ApplicationID.DbValue = row("ApplicationID")
            ApplicationServices.ServiceName.DbValue = row("ServiceName")
            ApplicationServices.ServiceDescription.DbValue = row("ServiceDescription")
        End Sub

        '
        ' Load old record
        '
        Public Function LoadOldRecord() As Boolean
            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' An empty ApplicationServiceID key makes the key invalid: OldRecordset is cleared and
            ' the result is False without a query.
            If (ew_NotEmpty(ApplicationServices.GetKey("ApplicationServiceID"))) Then
                ApplicationServices.ApplicationServiceID.CurrentValue = ApplicationServices.GetKey("ApplicationServiceID") ' ApplicationServiceID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If (bValidKey) Then
                ' With a valid key the record is queried. It returns True only if a row is read; a
                ' missing row gives False. On success OldRecordset is left holding the open
                ' reader.
                ApplicationServices.CurrentFilter = ApplicationServices.KeyFilter
                Dim sSql As String = ApplicationServices.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If (OldRecordset IsNot Nothing) Then
                    If OldRecordset.Read() Then
                        LoadRowValues(OldRecordset) ' Load row values
                        Return True
                    End If
                End If
                Return False
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Initialize URLs
            ViewUrl = ApplicationServices.ViewUrl
            ' The row URLs are captured before the render hooks, and RenderListOptions later uses
            ' them for this row's links.
            EditUrl = ApplicationServices.EditUrl
            InlineEditUrl = ApplicationServices.InlineEditUrl
            CopyUrl = ApplicationServices.CopyUrl
            InlineCopyUrl = ApplicationServices.InlineCopyUrl
            DeleteUrl = ApplicationServices.DeleteUrl

            ' Call Row_Rendering event
            ApplicationServices.Row_Rendering()

            ' View row
            If (ApplicationServices.RowType = EW_ROWTYPE_VIEW) Then ' View row

                ' ApplicationID
                If (ew_NotEmpty(ApplicationServices.ApplicationID.CurrentValue)) Then
                    ' The application name is looked up for display. For ApplicationID 7, if
                    ' ew_AdjustSql gives back "7", the query is "SELECT [ApplicationName] FROM
                    ' [dbo].[Application] WHERE ([ApplicationID] = 7) ORDER BY [ApplicationName]
                    ' Asc".
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(ApplicationServices.ApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' The first matching name is shown; with no match, the raw ApplicationID value
                    ' is shown instead.
                    If (drWrk.Read()) Then
                        ApplicationServices.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        ApplicationServices.ApplicationID.ViewValue = ApplicationServices.ApplicationID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty ApplicationID is shown as a database null and no lookup is run.
                    ApplicationServices.ApplicationID.ViewValue = System.DBNull.Value
                End If
                ApplicationServices.ApplicationID.ViewCustomAttributes = ""

                ' ServiceName
                ApplicationServices.ServiceName.ViewValue = ApplicationServices.ServiceName.CurrentValue
                ' ServiceName is shown as stored, without a lookup.
                ApplicationServices.ServiceName.ViewCustomAttributes = ""

                ' ApplicationID
                ApplicationServices.ApplicationID.LinkCustomAttributes = ""
                ' Both fields get empty link attributes, href and tooltip, so the list shows them
                ' as plain text.
                ApplicationServices.ApplicationID.HrefValue = ""
                ApplicationServices.ApplicationID.TooltipValue = ""

                ' ServiceName
                ApplicationServices.ServiceName.LinkCustomAttributes = ""
                ApplicationServices.ServiceName.HrefValue = ""
                ApplicationServices.ServiceName.TooltipValue = ""
            End If

            ' Call Row Rendered event (not for aggregate init rows)
            If (ApplicationServices.RowType <> EW_ROWTYPE_AGGREGATEINIT) Then
                ' Row_Rendered runs for every row type except aggregate-init rows; Row_Rendering
                ' runs for all of them.
                ApplicationServices.Row_Rendered()
            End If
        End Sub

        '
        ' Set up export options
        '
        Public Sub SetupExportOptions()
            ' All export formats are added, but only the print link is visible. The email link
            ' opens a dialog in the browser instead of linking to a URL.
            Dim oListOpt As cListOption

            ' Printer friendly
            oListOpt = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Export to Excel
            oListOpt = ExportOptions.Add("excel")
            oListOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oListOpt.Visible = False

            ' Export to Word
            oListOpt = ExportOptions.Add("word")
            oListOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oListOpt.Visible = False

            ' Export to Html
            oListOpt = ExportOptions.Add("html")
            oListOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oListOpt.Visible = False

            ' Export to Xml
            oListOpt = ExportOptions.Add("xml")
            oListOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oListOpt.Visible = False

            ' Export to Csv
            oListOpt = ExportOptions.Add("csv")
            oListOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oListOpt.Visible = False

            ' Export to Pdf
            oListOpt = ExportOptions.Add("pdf")
            oListOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oListOpt.Visible = False

            ' Export to Email
            oListOpt = ExportOptions.Add("email")
            oListOpt.Body = "<a name=""emf_ApplicationServices"" id=""emf_ApplicationServices"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_ApplicationServices',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fApplicationServiceslist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export
            If (ew_NotEmpty(ApplicationServices.Export) OrElse ew_NotEmpty(ApplicationServices.CurrentAction)) Then
                ' The export links are hidden during an export or when any current action is set,
                ' not only during grid add/edit.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        '
        ' Export to PDF
        '
        Public Sub ExportPDF(ByVal html As String)
            ' PDF export deletes temporary images, writes a plain message and ends the response,
            ' so no PDF is produced.
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Return error message in CustomError
            Return True
        End Function

        ' ListOptions Load event
        Public Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Public Sub ListOptions_Rendered()
        End Sub

#Region "Page Class Members"
        ''' <summary>
        ''' Scratch values shared between methods; RenderRow uses sFilterWrk, sWhereWrk, sSqlWrk and
        ''' drWrk for the ApplicationID lookup.
        ''' </summary>
        Private RsWrk As ArrayList
        Private drWrk As DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk As String()
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk As String()
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' DisplayRecs is the page size, with -1 meaning all records. StartRec is the 1-based first
        ''' record of the page. TotalRecs is -1 until LoadRecordset finds a count.
        ''' </summary>
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public Recordset As SqlDataReader
        Public OldRecordset As SqlDataReader
        Public EditRowCnt As Integer
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = ""
        Public RecPerRow As Integer
        Public ColCnt As Integer
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        Public RestoreSearch As Boolean
        Public Pager As Object
        Public x__Priv As Integer
#End Region

#Region "Message display"
        ''' <summary>
        ''' Setting a message adds to the text already stored in the session, through ew_AddMessage,
        ''' instead of replacing it. The text stays in the session until ShowMessage writes it out
        ''' and clears it.
        ''' </summary>
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ''' <summary>
        ''' Failure text is kept under its own session key and added to in the same way as Message.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ''' <summary>
        ''' Success text is kept under its own session key and added to in the same way as Message.
        ''' </summary>
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ''' <summary>
        ''' Plain, success and failure messages are shown in that order. Message_Showing may change
        ''' each one first. Each is cleared from the session only when it is written, so emptied
        ''' text is not shown.
        ''' </summary>
        Public Sub ShowMessage()
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            Dim sErrorMessage As String
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub
#End Region

#Region "Page Functions"
        ''' <summary>
        ''' The result always ends in "?" or "&amp;" so callers can append a parameter directly. The
        ''' "t=&lt;TableVar&gt;" token is added only when the table uses tokens in URLs.
        ''' </summary>
        Public ReadOnly Property PageUrl() As String
            Get
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ApplicationServices.UseTokenInUrl Then sUrl = sUrl & "t=" & ApplicationServices.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ''' <summary>
        ''' Page_DataRendering may change the header text by reference, and an empty result writes
        ''' nothing.
        ''' </summary>
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header
        End Sub

        ''' <summary>
        ''' Page_DataRendered may change the footer text by reference, and an empty result writes
        ''' nothing.
        ''' </summary>
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer
        End Sub

        ''' <summary>
        ''' Without URL tokens every request counts as a page request. With tokens, the posted "t"
        ''' is checked first and a query-string "t" overrides it. If neither is present the result
        ''' is False, so paging and sorting parameters are ignored.
        ''' </summary>
        Public Function IsPageRequest() As Boolean
            If ApplicationServices.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bPageRequest = ApplicationServices.TableVar = ObjForm.GetValue("t")
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = ApplicationServices.TableVar = ew_Get("t")
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function
#End Region

#Region "Class Variables"
        Public ReadOnly Property AspNetPage() As ApplicationServiceslist
            Get
                ' The parent page is cast to this page's own type; the cast fails if the object
                ' was built with another page as parent.
                Return CType(m_ParentPage, ApplicationServiceslist)
            End Get
        End Property

        ''' <summary>
        ''' The table object is stored on the parent page, so setting it here replaces the parent's
        ''' copy as well.
        ''' </summary>
        Public Property ApplicationServices As cApplicationServices
            Get
                Return ParentPage.ApplicationServices
            End Get
            Set
                ParentPage.ApplicationServices = Value
            End Set
        End Property

        ''' <summary>
        ''' The Users table object is stored on the parent page in the same way.
        ''' </summary>
        Public Property Users As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set
                ParentPage.Users = Value
            End Set
        End Property
#End Region

    End Class

End Class
