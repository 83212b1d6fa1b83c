' Serves the list page for the WebsiteInfo table. On load the outer page creates the nested page
' object, registers it as the current page, and runs its Page_Init and then its Page_Main; on
' unload it disposes that object. Page_Init enforces login and list permission, reads the export
' and grid-add parameters, and builds the row and export option sets. Page_Main reads the
' page-size, reset and sort commands from the query string, saves them through the shared table
' object, and stores the combined filter as the session WHERE clause. The remaining methods count
' and load rows, snap the start record to a page boundary, and fill each row's view values and
' links, reading the paging and table state set earlier.
Partial Public Class WebsiteInfolist
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Nested page object for this request. It stays Nothing until Page_Load runs, which is why the
    ''' unload handler checks it before disposing.
    ''' </summary>
    Public WebsiteInfo_list As cWebsiteInfo_list

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor stores this outer page as the parent and creates the shared language,
        ' table and user objects there if the parent does not already hold them.
        WebsiteInfo_list = New cWebsiteInfo_list(Me)
        CurrentPage = WebsiteInfo_list
        ' Page_Init must run before Page_Main, because Page_Main relies on the security object,
        ' the export setting and the list options that Page_Init prepares.
        WebsiteInfo_list.Page_Init()
        ' With buffering on, a later redirect from Page_Terminate can still clear whatever output
        ' was already written.
        Response.Buffer = True
        ew_Header(False)
        WebsiteInfo_list.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose calls Page_Terminate with an empty URL, so the connection and table objects are
        ' released without any redirect.
        If WebsiteInfo_list IsNot Nothing Then WebsiteInfo_list.Dispose()
    End Sub

    '
    ' Page class for "WebsiteInfo" (list page)
    '
    Public Class cWebsiteInfo_list
        Inherits AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' RenderRow reuses drWrk, sSqlWrk, sWhereWrk and sFilterWrk for each user-name lookup, so
        ''' every lookup overwrites the values left by the previous one.
        ''' </summary>
        Private drWrk As Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String

        ''' <summary>
        ''' RenderRow refreshes ViewUrl, EditUrl and the other per-row URLs from the table object.
        ''' RenderListOptions reads ViewUrl and EditUrl, so RenderRow must run first for each row.
        ''' </summary>
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""

        ' Export options
        Public ExportPrintUrl As String = ""
        ''' <summary>
        ''' The constructor builds each export URL by appending an export value to PageUrl, and
        ''' Page_Init reads that value back into WebsiteInfo.Export on the next request.
        ''' </summary>
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""

        ''' <summary>
        ''' The inline and grid URLs point back to this page with an "a" query value. AddUrl,
        ''' MultiDeleteUrl and MultiUpdateUrl point to separate pages.
        ''' </summary>
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""

        ' Page heading
        Public PageHeader As String = ""

        ' Page footer
        Public PageFooter As String = ""

        ''' <summary>
        ''' DisplayRecs is the number of rows per page, where -1 means all rows. StartRec is the
        ''' 1-based first row shown. TotalRecs is the count from LoadRecordset, or -1 when the count
        ''' could not be obtained.
        ''' </summary>
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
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
        Public x__Priv As Integer
        Public Recordset As System.Data.SqlClient.SqlDataReader
        ''' <summary>
        ''' LoadOldRecord fills this reader with the row that matches the current key.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader
        Public Pager As Object

        ' Message
        Public Property Message() As String
            Get
                ' The message lives in session under a fixed key, so it survives a redirect and
                ' appears on whichever page next calls ShowMessage.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal v As String)
                ' The setter starts from the text already in session. Convert.ToString turns a
                ' missing entry into an empty string, whereas CStr in the getter returns Nothing
                ' for it. The setter then stores back whatever ew_AddMessage leaves in s, so a new
                ' message is combined with the existing text rather than replacing it.
                Dim s As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(s, v)
                ew_Session("Travel_System_Centralized_Message") = s
            End Set
        End Property

        ''' <summary>
        ''' This uses the same session-backed pattern as Message but its own key, so plain, failure
        ''' and success messages are stored and cleared independently.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal v As String)
                Dim s As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(s, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = s
            End Set
        End Property

        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal v As String)
                Dim s As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(s, v)
                ew_Session("Travel_System_Centralized_Success_Message") = s
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            Dim sErrorMsg As String
            ' Each of the three messages goes through Message_Showing, which can change it by
            ' reference, and is written with its own CSS class. Its session entry is emptied only
            ' when it was shown, so each message prints once. The order is plain, then success,
            ' then failure.
            Dim sMsg As String = Message
            Message_Showing(sMsg, "")
            If ew_NotEmpty(sMsg) Then
                ew_Write("<p class=""ewMessage"">" & sMsg & "</p>")
                ew_Session("Travel_System_Centralized_Message") = ""
            End If
            Dim sSuccessMsg As String = SuccessMessage
            Message_Showing(sSuccessMsg, "success")
            If ew_NotEmpty(sSuccessMsg) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMsg & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = ""
            End If
            sErrorMsg = FailureMessage
            Message_Showing(sErrorMsg, "failure")
            If ew_NotEmpty(sErrorMsg) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMsg & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = ""
            End If
        End Sub

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' Page_DataRendering receives the header by reference and may change or blank it
            ' before the empty check decides whether anything is written.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' With token mode on, the result is the current page followed by "?t=", the table
                ' variable and "&". With it off, the result is just the page and "?". Either way,
                ' callers can append the next query parameter directly.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If WebsiteInfo.UseTokenInUrl Then sUrl &= "t=" & WebsiteInfo.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' In token mode a request belongs to this page only when its "t" value equals
            ' TableVar. A query-string "t" overrides a posted one because it is checked second.
            ' Without token mode every request counts.
            If WebsiteInfo.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bPageRequest = (WebsiteInfo.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (WebsiteInfo.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        Public ReadOnly Property AspNetPage() As WebsiteInfolist
            Get
                Return CType(m_ParentPage, WebsiteInfolist)
            End Get
        End Property

        Public Property WebsiteInfo() As cWebsiteInfo
            Get
                ' The table and user objects live on the parent page, so every page object that
                ' shares this parent also shares these instances.
                Return ParentPage.WebsiteInfo
            End Get
            Set(ByVal v As cWebsiteInfo)
                ParentPage.WebsiteInfo = v
            End Set
        End Property

        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The parent page is kept in m_ParentPage, which is where the WebsiteInfo and Users
            ' properties read and write.
            m_ParentPage = APage
            m_Page = Me

            ' Page ID
            m_PageID = "list"

            ' Page object name
            m_PageObjName = "WebsiteInfo_list"
            m_PageObjTypeName = "cWebsiteInfo_list"
            ' Each shared object is created only if the parent lacks it. This must happen before
            ' the PageUrl calls below, because PageUrl reads WebsiteInfo.
            If Language Is Nothing Then Language = New cLanguage(Me)
            If WebsiteInfo Is Nothing Then WebsiteInfo = New cWebsiteInfo(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name (for backward compatibility only)
            m_TableName = "WebsiteInfo"

            ' Table object (WebsiteInfo)
            m_Table = WebsiteInfo
            CurrentTable = WebsiteInfo

            ' Export url
            ExportPrintUrl = PageUrl & "export=print"
            ' The export URLs are built once here, so they carry the table token exactly as
            ' PageUrl produced it when the page was constructed.
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Initialize
            AddUrl = "WebsiteInfoadd.aspx"
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "WebsiteInfodelete.aspx"
            MultiUpdateUrl = "WebsiteInfoupdate.aspx"

            ' Initialize connection
            If Conn Is Nothing Then Conn = New cConnection()

            ' List options
            ListOptions = New cListOptions()

            ' Export options
            ExportOptions = New cListOptions()
            ' Export links render inside span tags separated by two non-breaking spaces. The row
            ' options keep the cListOptions defaults.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Initialize page object when first called
        '
        Public Sub Page_Init()
            Dim iGridAddRowCount As Integer

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin is attempted only when the user is not logged in. If it also fails, the
            ' current URL is saved and Page_Terminate redirects to login.aspx.
            ' Response.Redirect(url) ends the response, so the rest of Page_Init does not run.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table load between the loading and loaded hooks. Login is then
            ' checked again, and CanList alone decides whether the user may open this list page.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, but both hooks around it always
            ' run.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If ew_Get("export") <> "" Then
                ' An export value in the query string takes precedence over a posted exporttype.
                ' When neither is given, the current URL is kept as ExportReturnUrl.
                WebsiteInfo.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                WebsiteInfo.Export = ew_Post("exporttype")
            Else
                WebsiteInfo.ExportReturnUrl = ew_CurrentUrl()
            End If
            ' The export type and table variable are copied into globals because the page header
            ' reads them.
            gsExport = WebsiteInfo.Export ' Get export parameter, used in header
            gsExportFile = WebsiteInfo.TableVar ' Get export file, used in header
            ' For example, gridaddcnt=5 sets GridAddRowCount to 5. A converted value of 0 or less
            ' leaves the table's setting unchanged.
            iGridAddRowCount = ew_ConvertToInt(ew_Get("gridaddcnt"))
            If iGridAddRowCount > 0 Then WebsiteInfo.GridAddRowCount = iGridAddRowCount

            ' List options
            SetupListOptions()

            ' Export options
            SetupExportOptions()
            ' Both option sets are built before the Page_Loading and Page_Load hooks run, so those
            ' hooks can adjust them.
            ParentPage.Page_Loading()

            ' Page_Load
            Page_Load()
        End Sub

        '
        ' Page class destructor
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the page is the same as terminating it without a redirect URL.
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' The steps run in a fixed order: the local unload hook, the global hook, and the
            ' redirect hook (which may change url by reference). Next the connection, table and
            ' user objects are disposed. The redirect happens last, and only when the URL is
            ' non-empty.
            Page_Unload()

            ' Global Page Unloaded event
            ParentPage.Page_Unloaded()
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()
            WebsiteInfo.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Clearing the buffered response before redirecting discards any HTML already
                ' written for this page.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main processing
        '
        Public Sub Page_Main()

            ' Setup other options
            DisplayRecs = 20
            ' These are starting defaults. DisplayRecs is replaced further down by the page size
            ' stored on the table object.
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String = ""
            DbMasterFilter = "" ' Init master filter
            DbDetailFilter = "" ' Init detail filter
            ' Query-string commands for page size, reset and sort are processed only when the
            ' request belongs to this page.
            If IsPageRequest() Then ' Validate request

                ' Set up records per page
                SetUpDisplayRecs()

                ' Handle reset command
                ResetCmd()

                ' Hide all options
                If ew_NotEmpty(WebsiteInfo.Export) OrElse WebsiteInfo.CurrentAction = "gridadd" OrElse WebsiteInfo.CurrentAction = "gridedit" Then
                    ' During an export or a grid add or edit, both the per-row links and the
                    ' export links are hidden.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up Sorting Order
                SetUpSortOrder()
            End If

            ' Restore display records
            If WebsiteInfo.RecordsPerPage = -1 OrElse WebsiteInfo.RecordsPerPage > 0 Then
                ' SetUpDisplayRecs stores the page size, so it persists across requests. For
                ' example, a stored -1 or 50 is used as is, while 0 or any other negative value
                ' falls back to 20.
                DisplayRecs = WebsiteInfo.RecordsPerPage
            Else
                DisplayRecs = 20
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build list filter
            sFilter = ""
            ' Without list permission, the filter "(0=1)" matches no rows. The detail filter and
            ' SearchWhere are then appended to it with ew_AddFilter.
            If Not Me.Security.CanList Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Session WHERE clause
            WebsiteInfo.SessionWhere = sFilter
            ' CurrentFilter is emptied here. LoadRow and LoadOldRecord later set it to a key
            ' filter for single-row reads.
            WebsiteInfo.CurrentFilter = ""
        End Sub

        ' Set up number of records displayed per page
        Public Sub SetUpDisplayRecs()
            ' The page size changes only when RecPerPage is present. For example, "50" gives 50,
            ' "all" in any letter case gives -1, and "abc" gives 20. The new size is saved, and
            ' the start row resets to 1 because the old start may not fall on a page boundary of
            ' the new size.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20 ' Non-numeric, load default
                    End If
                End If
                WebsiteInfo.RecordsPerPage = DisplayRecs ' Save to Session

                ' Reset start position
                StartRec = 1
                WebsiteInfo.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up sorting order
        Public Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' The requested order and direction are stored, then passed to UpdateSort for each
                ' of the two sortable fields. The start position resets because the row order has
                ' changed.
                WebsiteInfo.CurrentOrder = ew_Get("order")
                WebsiteInfo.CurrentOrderType = ew_Get("ordertype")

                ' Field WebsiteName_AR
                WebsiteInfo.UpdateSort(WebsiteInfo.WebsiteName_AR)

                ' Field WebsiteName_EN
                WebsiteInfo.UpdateSort(WebsiteInfo.WebsiteName_EN)
                WebsiteInfo.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load Sorting Order
        Public Sub LoadSortOrder()
            ' A sort order already in session takes precedence. The table's default SqlOrderBy is
            ' used only when none is stored, and it is then saved so later requests keep it.
            Dim sOrderBy As String = WebsiteInfo.SessionOrderBy
            If sOrderBy = "" Then
                If WebsiteInfo.SqlOrderBy <> "" Then
                    sOrderBy = WebsiteInfo.SqlOrderBy
                    WebsiteInfo.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        ' Reset command
        ' - cmd=resetsort (Reset sort parameters)
        Public Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then
                ' cmd=resetsort clears the session order and both field sort markers. Any
                ' non-empty cmd, recognised or not, resets the start row to 1.
                Dim sCmd As String = ew_Get("cmd")

                ' Reset sorting order
                If ew_SameText(sCmd, "resetsort") Then
                    Dim sOrderBy As String = ""
                    WebsiteInfo.SessionOrderBy = sOrderBy
                    WebsiteInfo.WebsiteName_AR.Sort = ""
                    WebsiteInfo.WebsiteName_EN.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                WebsiteInfo.StartRecordNumber = StartRec
            End If
        End Sub

        ' Set up list options
        Public Sub SetupListOptions()

            ' "view"
            Dim oListOpt As cListOption
            ' Both row options sit to the right of the row and are visible only when the user has
            ' view or edit permission. The ListOptions_Load hook can add or change options
            ' afterwards.
            oListOpt = ListOptions.Add("view")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Me.Security.CanView
            oListOpt.OnLeft = False

            ' "edit"
            oListOpt = ListOptions.Add("edit")
            oListOpt.CssStyle = "white-space: nowrap;"
            oListOpt.Visible = Me.Security.CanEdit
            oListOpt.OnLeft = False

            ' Set up list options (extend)
            ListOptions_Load()
        End Sub

        ' Render list options
        Public Sub RenderListOptions()
            ' Defaults are reloaded before the bodies are filled. A link body is set only when the
            ' user has permission and the option is still visible, since Page_Main may have hidden
            ' every option. The links use the URLs from the latest RenderRow call.
            ListOptions.LoadDefault()

            ' "view"
            Dim oListOpt As cListOption
            If Me.Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                oListOpt = ListOptions.GetItem("view")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Me.Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                oListOpt = ListOptions.GetItem("edit")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' Set up list options (extend)
            RenderListOptionsExt()

            ' Call ListOptions_Rendered event
            ListOptions_Rendered()
        End Sub

        ' Add your extension code here
        Public Sub RenderListOptionsExt()
        End Sub

        '
        ' Set up starting record parameters
        Public Sub SetUpStartRec()
            ' A page size of 0 would cause a division by zero in the arithmetic below, so the
            ' method exits early. TotalRecs must already be set by LoadRecordset, because every
            ' clamp below depends on it.
            If DisplayRecs = 0 Then Exit Sub
            If IsPageRequest() Then ' Validate request
                ' A numeric start value takes precedence over pageno, and both are saved as the
                ' table's start record number.
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    WebsiteInfo.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' For example, pageno=3 with 20 rows per page gives 41. With 45 rows the last
                    ' page starts at ((45-1)\20)*20+1 = 41, so pageno=5 (which gives 81) is
                    ' clamped to 41. pageno=0 gives -19 and resets to 1.
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    WebsiteInfo.StartRecordNumber = StartRec
                End If
            End If
            ' The stored value is always read back, so a request without start or pageno keeps the
            ' previous position.
            StartRec = WebsiteInfo.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                WebsiteInfo.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                ' For example, StartRec 100 with 45 rows and 20 per page moves to 41, the first
                ' row of the last page. With 0 rows the same formula gives 1.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                WebsiteInfo.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' For example, StartRec 27 with 20 per page leaves a remainder of 6, so it snaps
                ' back to 21, the start of its page.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                WebsiteInfo.StartRecordNumber = StartRec
            End If
        End Sub

        ' Load recordset
        Public Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            ' Call Recordset Selecting event
            WebsiteInfo.Recordset_Selecting(WebsiteInfo.CurrentFilter)

            ' Load list page SQL
            Dim sSql As String = WebsiteInfo.ListSQL

            ' Load recordset
            TotalRecs = -1
            ' The count comes from a scalar COUNT query. Any exception leaves TotalRecs at -1 and
            ' is otherwise ignored.
            Try
                Dim sCntSql As String = WebsiteInfo.SelectCountSQL
                TotalRecs = Conn.ExecuteScalar(sCntSql)
            Catch
                TotalRecs = -1
            End Try
            Dim rs As System.Data.SqlClient.SqlDataReader = Conn.GetDataReader(sSql)

            ' If the count failed and the reader has rows, every row is read to count them. The
            ' reader is then closed and the query rerun, because the reader cannot rewind. An
            ' empty reader leaves TotalRecs at -1.
            If TotalRecs < 0 AndAlso Not rs Is Nothing AndAlso rs.HasRows Then ' Get record count
                TotalRecs = 0
                Do While rs.Read
                    TotalRecs += 1
                Loop
                rs.Close()
                rs = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            WebsiteInfo.Recordset_Selected(rs)
            ' The caller receives the open reader and is responsible for reading and closing it.
            Return rs
        End Function

        ' Load row based on key values
        Public Function LoadRow() As Boolean
            Dim res As Boolean
            Dim rs As System.Data.SqlClient.SqlDataReader = Nothing
            ' The key filter is built from the current key values. Row_Selecting may change it by
            ' reference before it becomes CurrentFilter and shapes the SQL.
            Dim sFilter As String = WebsiteInfo.KeyFilter

            ' Call Row Selecting event
            WebsiteInfo.Row_Selecting(sFilter)

            ' Load SQL based on filter
            WebsiteInfo.CurrentFilter = sFilter
            Dim sSql As String = WebsiteInfo.SQL
            Try
                ' The temporary reader is closed in Finally, even on error. Any exception, like a
                ' missing row, makes the method return False.
                rs = Conn.GetTempDataReader(sSql)
                If Not rs.Read Then
                    res = False
                Else
                    Call LoadRowValues(rs) ' Load row values
                    res = True
                End If
            Catch
                res = False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return res
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader changes nothing, so the fields keep their previous values.
            ' Otherwise Row_Selected sees the row dictionary first, and then each column is copied
            ' to its field's DbValue. Logo is copied to its Upload object instead.
            If dr Is Nothing Then Exit Sub
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            WebsiteInfo.Row_Selected(row)
            WebsiteInfo.WebsiteInfoID.DbValue = row("WebsiteInfoID")
            WebsiteInfo.WebsiteName_AR.DbValue = row("WebsiteName_AR")
            WebsiteInfo.WebsiteName_EN.DbValue = row("WebsiteName_EN")
            WebsiteInfo.AddressAR.DbValue = row("AddressAR")
            WebsiteInfo.AddressEN.DbValue = row("AddressEN")
            WebsiteInfo.Hotline.DbValue = row("Hotline")
            WebsiteInfo.Mobile.DbValue = row("Mobile")
            WebsiteInfo.Phone.DbValue = row("Phone")
            WebsiteInfo.Logo.Upload.DbValue = row("Logo")
            WebsiteInfo.Domain.DbValue = row("Domain")
            WebsiteInfo.BCC_Emails.DbValue = row("BCC_Emails")
            WebsiteInfo.Sender_Email.DbValue = row("Sender_Email")
            WebsiteInfo.AboutMailEn.DbValue = row("AboutMailEn")
            WebsiteInfo.AboutMailAr.DbValue = row("AboutMailAr")
            WebsiteInfo.Map.DbValue = row("Map")
            WebsiteInfo.FacebookBlugen.DbValue = row("FacebookBlugen")
            WebsiteInfo.UserID_Add.DbValue = row("UserID_Add")
            WebsiteInfo.Date_Add.DbValue = row("Date_Add")
            WebsiteInfo.UserID_Edit.DbValue = row("UserID_Edit")
            WebsiteInfo.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Load old record
        Public Function LoadOldRecord() As Boolean
            ' Load key based on filter
            Dim bValidKey As Boolean = True
            ' An empty key skips the lookup, sets OldRecordset to Nothing and returns False. With
            ' a key, the method returns True only when the row is found and loaded.
            If ew_NotEmpty(WebsiteInfo.GetKey("WebsiteInfoID")) Then
                WebsiteInfo.WebsiteInfoID.CurrentValue = WebsiteInfo.GetKey("WebsiteInfoID")
            Else
                bValidKey = False
            End If

            If bValidKey Then
                ' Load row values
                WebsiteInfo.CurrentFilter = WebsiteInfo.KeyFilter
                Dim sSql As String = WebsiteInfo.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset)
                    Return True
                End If
                Return False
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        ' Render row values based on field settings
        Public Sub RenderRow()
            ' The per-row URLs are copied from the table object at the start of each render, so
            ' RenderListOptions builds this row's links rather than the previous row's.
            ViewUrl = WebsiteInfo.ViewUrl
            EditUrl = WebsiteInfo.EditUrl
            InlineEditUrl = WebsiteInfo.InlineEditUrl
            CopyUrl = WebsiteInfo.CopyUrl
            InlineCopyUrl = WebsiteInfo.InlineCopyUrl
            DeleteUrl = WebsiteInfo.DeleteUrl

            ' Call Row_Rendering event
            WebsiteInfo.Row_Rendering()

            '  Common render codes
            If WebsiteInfo.RowType = EW_ROWTYPE_VIEW Then  ' View row

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.ViewValue = WebsiteInfo.WebsiteName_AR.CurrentValue
                ' In view rows, most displayed fields copy CurrentValue to ViewValue unchanged and
                ' clear their custom attributes. Only Logo, the two user IDs and the two dates are
                ' transformed.
                WebsiteInfo.WebsiteName_AR.ViewCustomAttributes = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.ViewValue = WebsiteInfo.WebsiteName_EN.CurrentValue
                WebsiteInfo.WebsiteName_EN.ViewCustomAttributes = ""

                ' Mobile
                WebsiteInfo.Mobile.ViewValue = WebsiteInfo.Mobile.CurrentValue
                WebsiteInfo.Mobile.ViewCustomAttributes = ""

                ' Logo
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' Logo is shown from the stored upload value in DbValue, not from
                    ' CurrentValue. A DBNull value becomes an empty string.
                    WebsiteInfo.Logo.ViewValue = WebsiteInfo.Logo.Upload.DbValue
                Else
                    WebsiteInfo.Logo.ViewValue = ""
                End If
                WebsiteInfo.Logo.ViewCustomAttributes = ""

                ' Domain
                WebsiteInfo.Domain.ViewValue = WebsiteInfo.Domain.CurrentValue
                WebsiteInfo.Domain.ViewCustomAttributes = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.ViewValue = WebsiteInfo.Sender_Email.CurrentValue
                WebsiteInfo.Sender_Email.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(WebsiteInfo.UserID_Add.CurrentValue) Then
                    ' A non-empty user ID triggers one query for the matching FullName in Users. A
                    ' found name is shown; otherwise the raw ID is shown. An empty ID shows
                    ' DBNull. The WHERE builder always produces exactly one bracketed condition
                    ' here. The temporary reader is closed before the next lookup.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(WebsiteInfo.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        WebsiteInfo.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        WebsiteInfo.UserID_Add.ViewValue = WebsiteInfo.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    WebsiteInfo.UserID_Add.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                WebsiteInfo.Date_Add.ViewValue = WebsiteInfo.Date_Add.CurrentValue
                ' The date is first copied, then reformatted in place using format code 11.
                WebsiteInfo.Date_Add.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Add.ViewValue, 11)
                WebsiteInfo.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(WebsiteInfo.UserID_Edit.CurrentValue) Then
                    ' This lookup follows the same steps as the UserID_Add lookup: the user's
                    ' FullName is shown when found, the raw ID when not, and DBNull when the ID is
                    ' empty.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(WebsiteInfo.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        WebsiteInfo.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        WebsiteInfo.UserID_Edit.ViewValue = WebsiteInfo.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    WebsiteInfo.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.ViewValue = WebsiteInfo.Date_Edit.CurrentValue
                WebsiteInfo.Date_Edit.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Edit.ViewValue, 11)
                WebsiteInfo.Date_Edit.ViewCustomAttributes = ""

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.LinkCustomAttributes = ""
                ' The two name columns get no link and no tooltip.
                WebsiteInfo.WebsiteName_AR.HrefValue = ""
                WebsiteInfo.WebsiteName_AR.TooltipValue = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.LinkCustomAttributes = ""
                WebsiteInfo.WebsiteName_EN.HrefValue = ""
                WebsiteInfo.WebsiteName_EN.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If WebsiteInfo.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs for every row type except aggregate-init rows.
                WebsiteInfo.Row_Rendered()
            End If
        End Sub

        ' Set up export options
        Public Sub SetupExportOptions()

            ' Printer friendly
            Dim oExportOpt As cListOption
            ' Only the printer-friendly link is visible. The other export links are built but
            ' hidden. The email link opens a client-side dialog bound to the fWebsiteInfolist
            ' form. Any export or current action hides all of them.
            oExportOpt = ExportOptions.Add("print")
            oExportOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oExportOpt.Visible = True

            ' Export to Excel
            oExportOpt = ExportOptions.Add("excel")
            oExportOpt.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            oExportOpt.Visible = False

            ' Export to Word
            oExportOpt = ExportOptions.Add("word")
            oExportOpt.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            oExportOpt.Visible = False

            ' Export to Html
            oExportOpt = ExportOptions.Add("html")
            oExportOpt.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            oExportOpt.Visible = False

            ' Export to Xml
            oExportOpt = ExportOptions.Add("xml")
            oExportOpt.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            oExportOpt.Visible = False

            ' Export to Csv
            oExportOpt = ExportOptions.Add("csv")
            oExportOpt.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            oExportOpt.Visible = False

            ' Export to Pdf
            oExportOpt = ExportOptions.Add("pdf")
            oExportOpt.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            oExportOpt.Visible = False

            ' Export to Email
            oExportOpt = ExportOptions.Add("email")
            oExportOpt.Body = "<a name=""emf_WebsiteInfo"" id=""emf_WebsiteInfo"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_WebsiteInfo',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fWebsiteInfolist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oExportOpt.Visible = False

            ' Hide all options if export/action
            If ew_NotEmpty(WebsiteInfo.Export) OrElse ew_NotEmpty(WebsiteInfo.CurrentAction) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export data in PDF format
        Public Sub ExportPDF(ByVal html As String)
            ' Temporary images are deleted, a fixed notice is written, and the response is ended,
            ' so nothing after this call runs.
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
        Public Sub Message_Showing(ByRef msg As String, ByVal [type] As String)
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
            Form_CustomValidate = True
        End Function

        ' ListOptions Load event
        Public Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Public Sub ListOptions_Rendered()
        End Sub

    End Class

End Class
