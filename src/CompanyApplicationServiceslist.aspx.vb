' Serves the list page for CompanyApplicationServices records. Page_Load builds the nested page
' object, makes it the current page, and runs Page_Init and then Page_Main; Page_Unload disposes
' it. Page_Init checks login and list permission, sending the user to login.aspx when either
' fails, reads the export mode and prepares the row and export options. Page_Main turns
' query-string search, sort, paging and reset parameters into a filter and sort order kept in
' Session through the table object. LoadRecordset, SetUpStartRec, RenderRow and RenderListOptions
' are not called from Page_Main; they supply rows, the page position and the per-row display
' values and links.
Partial Public Class CompanyApplicationServiceslist
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class
    '
    Public CompanyApplicationServices_list As cCompanyApplicationServices_list

    '
    ' Page main
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The order matters. CurrentPage is set before Page_Init so that shared helpers see this
        ' object. Page_Init may end the request with a redirect to the login page, and in that
        ' case Page_Main is not reached.
        CompanyApplicationServices_list = New cCompanyApplicationServices_list(Me)
        CurrentPage = CompanyApplicationServices_list
        CompanyApplicationServices_list.Page_Init()
        ' Output is buffered so that Page_Terminate can call Response.Clear and discard anything
        ' already written before it redirects.
        Response.Buffer = True
        ew_Header(False) ' This is required for Unicode
        CompanyApplicationServices_list.Page_Main()
    End Sub

    '
    ' Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The field is Nothing when construction failed. Dispose calls Page_Terminate with an
        ' empty URL, so unloading releases the connection and table objects but does not redirect.
        If CompanyApplicationServices_list IsNot Nothing Then
            CompanyApplicationServices_list.Dispose()
        End If
    End Sub

    '
    ' List page class
    '
    Public Class cCompanyApplicationServices_list
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Work variables
        Private RsWrk As ArrayList
        ''' <summary>
        ''' These working fields are reused by RenderRow for every lookup. drWrk holds the temporary
        ''' reader for one lookup at a time, alwrk holds the option list built for a search
        ''' dropdown, and odwrk holds a single option entry.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String

        ''' <summary>
        ''' The getter returns the raw Session value. The setter appends through ew_AddMessage
        ''' rather than replacing, so several assignments in one request add up until ShowMessage
        ''' writes the text and clears it. Convert.ToString turns a missing Session entry into an
        ''' empty string before the append.
        ''' </summary>
        Public Property Message() As String
            Get ' Get message from Session
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal v As String) ' Save message to Session
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Works like Message but keeps its text under a separate Session key. Page_Main assigns
        ''' the search validation error here, and ShowMessage writes it with the ewErrorMessage
        ''' class.
        ''' </summary>
        Public Property FailureMessage() As String
            Get ' Get failure message from Session
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal v As String) ' Save failure message to Session
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Works like Message under its own Session key. ShowMessage writes it with the
        ''' ewSuccessMessage class.
        ''' </summary>
        Public Property SuccessMessage() As String
            Get ' Get success message from Session
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal v As String) ' Save success message to Session
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        ' Show message
        Sub ShowMessage()
            ' The three kinds are written in a fixed order: general, then success, then failure.
            ' Each text first goes through the Message_Showing hook, which receives it ByRef
            ' together with a type tag ("", "success" or "failure"). Its Session entry is cleared
            ' only when the text is non-empty after the hook, so each message is shown once. If
            ' the hook blanks a message, its Session entry stays as it was.
            Dim sErrorMessage As String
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
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Read-only
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so callers append "name=value" directly.
                ' With tokens on, it reads like "page.aspx?t=<TableVar>&", and the constructor
                ' adds "export=print" to that to get the print URL.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If CompanyApplicationServices.UseTokenInUrl Then sUrl &= "t=" & CompanyApplicationServices.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        ''' <summary>
        ''' The per-row URLs (view, edit, copy, delete, inline edit and inline copy) are overwritten
        ''' for each row by RenderRow. The export, add, grid and multi-action URLs are set once in
        ''' the constructor.
        ''' </summary>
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
        Public MultiDeleteUrl As String = "" ' Multi delete URL
        Public MultiUpdateUrl As String = "" ' Multi update URL
        ''' <summary>
        ''' Both start empty. They are written only if they are non-empty after the
        ''' Page_DataRendering or Page_DataRendered hook has had a chance to change them.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Show Page Header
        Sub ShowPageHeader()
            ' The hook gets a ByRef copy, so it can supply a header even when PageHeader is empty.
            ' The wrapping paragraph is emitted only for non-empty text.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Sub ShowPageFooter()
            ' Same pattern as the header, using the Page_DataRendered hook, which receives the
            ' footer ByRef.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Check Token
        Function IsPageRequest() As Boolean
            ' With URL tokens on, the request counts as meant for this page only when a "t" value
            ' equals TableVar. The form value is checked first. A non-empty query-string "t" then
            ' overrides that result, so with form t=A, query t=B and TableVar B the answer is
            ' True. If neither source has a "t", the answer is False.
            If CompanyApplicationServices.UseTokenInUrl Then
                Dim bValidRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bValidRequest = (CompanyApplicationServices.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bValidRequest = (CompanyApplicationServices.TableVar = ew_Get("t"))
                End If
                Return bValidRequest
            Else
                Return True
            End If
        End Function

#Region "Page class"

        ' Page ID
        Public ReadOnly Property AspNetPage() As CompanyApplicationServiceslist
            Get
                ' m_ParentPage is stored as the base page type, so this cast gives typed access to
                ' the outer page.
                Return CType(m_ParentPage, CompanyApplicationServiceslist)
            End Get
        End Property

        ' Table class (for backward compatibility only)
        Public Property CompanyApplicationServices() As cCompanyApplicationServices
            Get
                ' The table object lives on the parent page and this property only forwards to it.
                ' Assigning here replaces the parent's instance for every other reader of it. The
                ' two properties below follow the same pattern.
                Return Me.ParentPage.CompanyApplicationServices
            End Get
            Set(ByVal v As cCompanyApplicationServices)
                Me.ParentPage.CompanyApplicationServices = v
            End Set
        End Property

        ' Table class (for backward compatibility only)
        Public Property CompanyApplicationServices_Archive() As cCompanyApplicationServices_Archive
            Get
                Return Me.ParentPage.CompanyApplicationServices_Archive
            End Get
            Set(ByVal v As cCompanyApplicationServices_Archive)
                Me.ParentPage.CompanyApplicationServices_Archive = v
            End Set
        End Property

        ' Table class (for backward compatibility only)
        Public Property Users() As cUsers
            Get
                Return Me.ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                Me.ParentPage.Users = v
            End Set
        End Property

        ' Constructor
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' The parent page is stored first because the table properties read ParentPage. The
            ' table object must exist before the export URLs are built, since PageUrl reads its
            ' UseTokenInUrl and TableVar.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "CompanyApplicationServices_list"
            m_PageObjTypeName = "cCompanyApplicationServices_list"

            ' Define page objects
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)
            ' Each table object is created only when the parent page does not already hold one, so
            ' an existing instance is reused rather than replaced.
            If CompanyApplicationServices Is Nothing Then CompanyApplicationServices = New cCompanyApplicationServices(Me)
            If CompanyApplicationServices_Archive Is Nothing Then CompanyApplicationServices_Archive = New cCompanyApplicationServices_Archive(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name
            m_TableName = "CompanyApplicationServices"

            ' Initialize table object
            m_Table = CompanyApplicationServices
            ' Both the inherited m_Table and the global CurrentTable point at the main table
            ' object, which shared helpers use through those references.
            CurrentTable = CompanyApplicationServices

            ' Export
            ExportPrintUrl = PageUrl & "export=print"
            ' Each export link is PageUrl plus an "export" value. Page_Init reads that value back
            ' to decide the export mode of the next request.
            ExportExcelUrl = PageUrl & "export=excel"
            ExportWordUrl = PageUrl & "export=word"
            ExportHtmlUrl = PageUrl & "export=html"
            ExportXmlUrl = PageUrl & "export=xml"
            ExportCsvUrl = PageUrl & "export=csv"
            ExportPdfUrl = PageUrl & "export=pdf"

            ' Table object (CompanyApplicationServices)
            AddUrl = "CompanyApplicationServicesadd.aspx?showdetail="
            ' The inline and grid modes stay on this page with an "a" action parameter. Adding,
            ' multi-delete and multi-update go to separate pages. AddUrl ends with an empty
            ' "showdetail=" value.
            InlineAddUrl = PageUrl & "a=add"
            GridAddUrl = PageUrl & "a=gridadd"
            GridEditUrl = PageUrl & "a=gridedit"
            MultiDeleteUrl = "CompanyApplicationServicesdelete.aspx"
            MultiUpdateUrl = "CompanyApplicationServicesupdate.aspx"

            ' Connect to database
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()

            ' List options
            ListOptions = New cListOptions()

            ' Export options
            ExportOptions = New cListOptions()
            ' Export links are rendered inside span tags and separated by two non-breaking spaces,
            ' unlike the row options, which keep the cListOptions defaults.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' Page_Init
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' The page tries automatic login once. If the user is still not logged in, the current
            ' URL is saved for return after login and Page_Terminate redirects. Response.Redirect
            ' with a URL ends the response, so the checks below run only for a logged-in user.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table are loaded between the two hooks. Login and then CanList
            ' are checked again afterwards, and a user without list permission is also sent to the
            ' login page.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            If Not Security.CanList Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx") ' Return to login page
            End If
            ' The user ID is loaded only for a logged-in user, between its own loading and loaded
            ' hooks.
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()
            ' The query-string "export" wins over a posted "exporttype". When neither is present,
            ' the request is a normal view, and its URL is kept as the place an export returns to.
            If ew_Get("export") <> "" Then
                CompanyApplicationServices.Export = ew_Get("export") ' Get export parameter, used in header
            ElseIf ew_Post("exporttype") <> "" Then
                CompanyApplicationServices.Export = ew_Post("exporttype") ' Get export parameter, used in header
            Else
                CompanyApplicationServices.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = CompanyApplicationServices.Export ' Get export parameter, used in header
            gsExportFile = CompanyApplicationServices.TableVar ' Get export file, used in header
            ' Only a positive "gridaddcnt" overrides the table's grid-add row count. Zero or a
            ' negative value leaves the count unchanged.
            Dim iGridAddRowCount As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            If iGridAddRowCount > 0 Then CompanyApplicationServices.GridAddRowCount = iGridAddRowCount

            ' Setup list and export options
            SetupListOptions()
            SetupExportOptions()

            ' Call Page Init
            Me.ParentPage.Page_Loading()
            Page_Load()
        End Sub

        ' Dispose
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing passes an empty URL, so Page_Terminate only runs its hooks and releases
            ' resources.
            Page_Terminate("")
        End Sub

        ' Page_Terminate
        Sub Page_Terminate(ByVal url As String)

            ' Page unload
            Page_Unload()

            ' Global page unloaded
            Me.ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Me.Conn.Dispose()

            ' Clean up global table objects
            CompanyApplicationServices.Dispose()
            ' The hooks run first, then the connection is closed, and then the table objects are
            ' disposed. Code in Page_Unload, Page_Unloaded or Page_Redirecting can therefore still
            ' use them.
            CompanyApplicationServices_Archive.Dispose()
            Users.Dispose()
            ' Page_Redirecting takes the URL ByRef, so it can change or blank the target before
            ' this test. Clearing the buffered response first keeps partial output out of the
            ' redirect.
            If ew_NotEmpty(url) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ' Page main
        Sub Page_Main()

            ' Paging variables
            DisplayRecs = 20 ' Number of displayed records per page
            ' These defaults can be overridden below. Paging size comes from "RecPerPage" or from
            ' Session, and the start record from the reset, search and sort steps.
            RecRange = 10 ' Paging range
            RecCnt = 0

            ' Search filters
            Dim sFilter As String
            ' sSrchAdvanced is filled only when ValidateSearch left gsSearchError empty. When
            ' validation fails, the error is moved into FailureMessage and this stays "", so
            ' SearchWhere falls back to the criteria already saved in Session.
            Dim sSrchAdvanced As String = "" ' Advanced search filter
            Dim sSrchBasic As String = "" ' Basic search filter
            sFilter = ""

            ' Master/Detail
            DbMasterFilter = ""
            ' Both detail filters are left empty here, so the final filter depends only on list
            ' permission and search criteria.
            DbDetailFilter = ""

            ' Check if Page Request
            If IsPageRequest() Then

                ' Set up records per page
                SetUpDisplayRecs()

                ' Process reset command
                ResetCmd()

                ' Hide list options
                If ew_NotEmpty(CompanyApplicationServices.Export) _
                    OrElse CompanyApplicationServices.CurrentAction = "gridadd" OrElse CompanyApplicationServices.CurrentAction = "gridedit" Then
                    ' Per-row and export options are hidden while exporting or in grid add or grid
                    ' edit mode. The steps that follow in this block run in a set order: query
                    ' values are loaded, validated and possibly replaced from Session before the
                    ' advanced search SQL is built from them.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Get search values
                LoadSearchValues()

                ' Validate search
                If Not ValidateSearch() Then FailureMessage = gsSearchError

                ' Restore search parms from Session
                RestoreSearchParms()

                ' Call Recordset SearchValidated event
                CompanyApplicationServices.Recordset_SearchValidated()

                ' Set up sorting order
                SetUpSortOrder()

                ' Get search criteria for advanced search
                If ew_Empty(gsSearchError) Then sSrchAdvanced = AdvancedSearchWhere()
            End If

            ' Restore display records
            If CompanyApplicationServices.RecordsPerPage = -1 OrElse CompanyApplicationServices.RecordsPerPage > 0 Then
                ' A Session value of -1 means show all records, and any positive value is used as
                ' the page size. Zero or any other negative value falls back to 20.
                DisplayRecs = CompanyApplicationServices.RecordsPerPage ' Restore from Session
            Else
                DisplayRecs = 20 ' Load default
            End If

            ' Load Sorting Order
            LoadSortOrder()

            ' Build search criteria
            ew_AddFilter(SearchWhere, sSrchAdvanced)
            ' Non-empty parts are combined into the SearchWhere field, which the
            ' Recordset_Searching hook may then change ByRef.
            ew_AddFilter(SearchWhere, sSrchBasic)

            ' Call Recordset Searching event
            CompanyApplicationServices.Recordset_Searching(SearchWhere)

            ' Save search criteria
            If ew_NotEmpty(SearchWhere) Then
                ' When this request produced criteria and none came from advanced search, the
                ' stored advanced values are cleared so they do not return later. Fresh criteria
                ' reset paging to the first record, for example after submitting x_Price=5.
                ' Criteria restored from Session keep the current page. With no criteria at all,
                ' the last saved SearchWhere is reused.
                If ew_Empty(sSrchAdvanced) Then ResetAdvancedSearchParms()
                CompanyApplicationServices.SearchWhere = SearchWhere ' Save to Session
                If Not RestoreSearch Then
                    StartRec = 1 ' Reset start record counter
                    CompanyApplicationServices.StartRecordNumber = StartRec
                End If
            Else
                SearchWhere = CompanyApplicationServices.SearchWhere
            End If

            ' Build filter
            sFilter = ""
            ' "(0=1)" matches no rows, which blocks listing even if the permission test in
            ' Page_Init was passed. The detail filter and the search criteria are then added to
            ' it.
            If Not Security.CanList Then sFilter = "(0=1)" ' Filter all records
            ew_AddFilter(sFilter, DbDetailFilter)
            ew_AddFilter(sFilter, SearchWhere)

            ' Set up filter in Session
            CompanyApplicationServices.SessionWhere = sFilter
            CompanyApplicationServices.CurrentFilter = ""
        End Sub

        ' Set up number of records displayed per page
        Sub SetUpDisplayRecs()
            ' A numeric "RecPerPage" is used as the page size, "all" in any case gives -1 (all
            ' records), and any other text gives 20. Any change is saved to Session and paging
            ' restarts at record 1, since the old start may not lie on a boundary of the new page
            ' size.
            Dim sWrk As String = ew_Get("RecPerPage")
            If sWrk <> "" Then
                If IsNumeric(sWrk) Then
                    DisplayRecs = ew_ConvertToInt(sWrk) ' Get from querystring
                Else
                    If ew_SameText(sWrk, "all") Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20
                    End If
                End If
                CompanyApplicationServices.RecordsPerPage = DisplayRecs ' Save to Session
                StartRec = 1
                CompanyApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        ' Build advanced search
        Function AdvancedSearchWhere() As String
            ' Without search permission no advanced criteria apply. Each field adds its own
            ' condition to sWhere, with multi-value matching off for every field. When any
            ' condition results, every field's values and operators are stored in Session, empty
            ' ones included, so that RestoreSearchParms can rebuild the same search on a later
            ' request.
            If Not Security.CanSearch Then Return ""
            Dim sWhere As String = ""
            BuildSearchSql(sWhere, CompanyApplicationServices.CompanyID, False) ' CompanyID
            BuildSearchSql(sWhere, CompanyApplicationServices.ApplicationID, False) ' ApplicationID
            BuildSearchSql(sWhere, CompanyApplicationServices.ApplicationServiceID, False) ' ApplicationServiceID
            BuildSearchSql(sWhere, CompanyApplicationServices.FromDate, False) ' FromDate
            BuildSearchSql(sWhere, CompanyApplicationServices.ToDate, False) ' ToDate
            BuildSearchSql(sWhere, CompanyApplicationServices.IsActive, False) ' IsActive
            BuildSearchSql(sWhere, CompanyApplicationServices.Price, False) ' Price
            BuildSearchSql(sWhere, CompanyApplicationServices.CurrencyID, False) ' CurrencyID
            BuildSearchSql(sWhere, CompanyApplicationServices.IsPaid, False) ' IsPaid
            BuildSearchSql(sWhere, CompanyApplicationServices.PayDate, False) ' PayDate
            BuildSearchSql(sWhere, CompanyApplicationServices.zEmail, False) ' Email
            BuildSearchSql(sWhere, CompanyApplicationServices.Notes, False) ' Notes
            BuildSearchSql(sWhere, CompanyApplicationServices.UserID_Add, False) ' UserID_Add
            BuildSearchSql(sWhere, CompanyApplicationServices.Date_Add, False) ' Date_Add
            BuildSearchSql(sWhere, CompanyApplicationServices.UserID_Edit, False) ' UserID_Edit
            BuildSearchSql(sWhere, CompanyApplicationServices.Date_Edit, False) ' Date_Edit

            ' Set up search parm
            If sWhere <> "" Then
                SetSearchParm(CompanyApplicationServices.CompanyID)
                SetSearchParm(CompanyApplicationServices.ApplicationID)
                SetSearchParm(CompanyApplicationServices.ApplicationServiceID)
                SetSearchParm(CompanyApplicationServices.FromDate)
                SetSearchParm(CompanyApplicationServices.ToDate)
                SetSearchParm(CompanyApplicationServices.IsActive)
                SetSearchParm(CompanyApplicationServices.Price)
                SetSearchParm(CompanyApplicationServices.CurrencyID)
                SetSearchParm(CompanyApplicationServices.IsPaid)
                SetSearchParm(CompanyApplicationServices.PayDate)
                SetSearchParm(CompanyApplicationServices.zEmail)
                SetSearchParm(CompanyApplicationServices.Notes)
                SetSearchParm(CompanyApplicationServices.UserID_Add)
                SetSearchParm(CompanyApplicationServices.Date_Add)
                SetSearchParm(CompanyApplicationServices.UserID_Edit)
                SetSearchParm(CompanyApplicationServices.Date_Edit)
            End If
            Return sWhere
        End Function

        ' Build search SQL
        Sub BuildSearchSql(ByRef Where As String, ByVal Fld As cField, ByVal MultiValue As Boolean)
            ' Value 1 and value 2 with their operators and a joining condition come from the
            ' field's AdvancedSearch state, which LoadSearchValues or GetSearchParm filled.
            Dim FldVal As String = CStr(Fld.AdvancedSearch.SearchValue)
            Dim FldOpr As String = Fld.AdvancedSearch.SearchOperator
            Dim FldCond As String = Fld.AdvancedSearch.SearchCondition
            Dim FldVal2 As String = CStr(Fld.AdvancedSearch.SearchValue2)
            Dim FldOpr2 As String = Fld.AdvancedSearch.SearchOperator2
            Dim sSql As String = ""
            ' Operators are trimmed and upper-cased, and an empty operator defaults to "=".
            FldOpr = FldOpr.Trim.ToUpper
            If FldOpr = "" Then FldOpr = "="
            FldOpr2 = FldOpr2.Trim.ToUpper
            If FldOpr2 = "" Then FldOpr2 = "="
            ' Multi-value matching survives only when the first operator is LIKE, and the second
            ' is LIKE or the second value is empty. Every caller in this file passes False, so the
            ' single-value branch is the one that runs here.
            If FldOpr <> "LIKE" Then MultiValue = False
            If FldOpr2 <> "LIKE" AndAlso FldVal2 <> "" Then MultiValue = False
            If MultiValue Then
                Dim sSql1 As String = If(FldVal <> "", ew_GetMultiSearchSql(Fld, FldVal), "") ' Field value 1
                Dim sSql2 As String = If(FldVal2 <> "" AndAlso FldCond <> "", ew_GetMultiSearchSql(Fld, FldVal2), "") ' Field value 2
                sSql = sSql1 ' Build final SQL
                If sSql2 <> "" Then
                    If sSql <> "" Then
                        ' For example, parts A and B with condition OR give "(A) OR (B)". The
                        ' second value is used only when a condition is given.
                        sSql = "(" & sSql & ") " & FldCond & " (" & sSql2 & ")"
                    Else
                        sSql = sSql2
                    End If
                End If
            Else
                ' Boolean and date values are converted first. ew_GetSearchSql then builds one
                ' condition from both values, both operators and the joining condition, and that
                ' condition is added to the caller's Where.
                FldVal = ConvertSearchValue(Fld, FldVal)
                FldVal2 = ConvertSearchValue(Fld, FldVal2)
                sSql = ew_GetSearchSql(Fld, FldVal, FldOpr, FldCond, FldVal2, FldOpr2)
            End If
            ew_AddFilter(Where, sSql)
        End Sub

        ' Set up search parm
        Sub SetSearchParm(ByVal Fld As cField)
            ' Substring(2) drops the first two characters of FldVar, so FldVar must be at least
            ' two characters long. For example, "x_Price" gives "Price" and the Session keys
            ' x_Price (value), z_Price (operator), v_Price (condition), y_Price (second value) and
            ' w_Price (second operator). These names match the query parameters read by
            ' LoadSearchValues.
            Dim FldParm As String = Fld.FldVar.Substring(2)
            CompanyApplicationServices.SetAdvancedSearch("x_" & FldParm, Fld.AdvancedSearch.SearchValue)
            CompanyApplicationServices.SetAdvancedSearch("z_" & FldParm, Fld.AdvancedSearch.SearchOperator)
            CompanyApplicationServices.SetAdvancedSearch("v_" & FldParm, Fld.AdvancedSearch.SearchCondition)
            CompanyApplicationServices.SetAdvancedSearch("y_" & FldParm, Fld.AdvancedSearch.SearchValue2)
            CompanyApplicationServices.SetAdvancedSearch("w_" & FldParm, Fld.AdvancedSearch.SearchOperator2)
        End Sub

        ' Get search parm
        Sub GetSearchParm(ByVal Fld As cField)
            ' This is the inverse of SetSearchParm. It reads the five Session keys built the same
            ' way back into the field's AdvancedSearch state.
            Dim FldParm As String = Fld.FldVar.Substring(2)
            Fld.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_" & FldParm)
            Fld.AdvancedSearch.SearchOperator = CompanyApplicationServices.GetAdvancedSearch("z_" & FldParm)
            Fld.AdvancedSearch.SearchCondition = CompanyApplicationServices.GetAdvancedSearch("v_" & FldParm)
            Fld.AdvancedSearch.SearchValue2 = CompanyApplicationServices.GetAdvancedSearch("y_" & FldParm)
            Fld.AdvancedSearch.SearchOperator2 = CompanyApplicationServices.GetAdvancedSearch("w_" & FldParm)
        End Sub

        ' Convert search value
        Function ConvertSearchValue(ByRef Fld As cField, ByVal FldVal As String) As String
            If Fld.FldDataType = EW_DATATYPE_BOOLEAN Then
                ' For Boolean fields, "1", "y" or "t" in any case become "1", and any other
                ' non-empty text becomes "0". For example "Yes" gives "1" and "no" gives "0".
                If ew_NotEmpty(FldVal) Then FldVal = IIf(FldVal = "1" OrElse ew_SameText(FldVal, "y") OrElse ew_SameText(FldVal, "t"), "1", "0")
            ElseIf Fld.FldDataType = EW_DATATYPE_DATE Then
                ' Date values are turned back from the field's display format before use in SQL.
                If ew_NotEmpty(FldVal) Then FldVal = ew_UnformatDateTime(FldVal, Fld.FldDateTimeFormat)
            End If
            ' Values of any other data type, and empty values of any type, are returned unchanged.
            Return FldVal
        End Function

        ' Clear all search parameters
        Sub ResetSearchParms()
            ' The page field and its Session copy are cleared together, so Page_Main cannot fall
            ' back to an older SearchWhere.
            SearchWhere = ""
            CompanyApplicationServices.SearchWhere = SearchWhere

            ' Clear advanced search parameters
            ResetAdvancedSearchParms()
        End Sub

        ' Clear all advanced search parameters
        Sub ResetAdvancedSearchParms()
            ' Every field's value is cleared. The two date-range fields also get their second
            ' value cleared and their condition reset to "AND". Stored operators (the z_ and w_
            ' keys) are left untouched.
            CompanyApplicationServices.SetAdvancedSearch("x_CompanyID", "")
            CompanyApplicationServices.SetAdvancedSearch("x_ApplicationID", "")
            CompanyApplicationServices.SetAdvancedSearch("x_ApplicationServiceID", "")
            CompanyApplicationServices.SetAdvancedSearch("x_FromDate", "")
            CompanyApplicationServices.SetAdvancedSearch("v_FromDate", "AND")
            CompanyApplicationServices.SetAdvancedSearch("y_FromDate", "")
            CompanyApplicationServices.SetAdvancedSearch("x_ToDate", "")
            CompanyApplicationServices.SetAdvancedSearch("v_ToDate", "AND")
            CompanyApplicationServices.SetAdvancedSearch("y_ToDate", "")
            CompanyApplicationServices.SetAdvancedSearch("x_IsActive", "")
            CompanyApplicationServices.SetAdvancedSearch("x_Price", "")
            CompanyApplicationServices.SetAdvancedSearch("x_CurrencyID", "")
            CompanyApplicationServices.SetAdvancedSearch("x_IsPaid", "")
            CompanyApplicationServices.SetAdvancedSearch("x_PayDate", "")
            CompanyApplicationServices.SetAdvancedSearch("x_zEmail", "")
            CompanyApplicationServices.SetAdvancedSearch("x_Notes", "")
            CompanyApplicationServices.SetAdvancedSearch("x_UserID_Add", "")
            CompanyApplicationServices.SetAdvancedSearch("x_Date_Add", "")
            CompanyApplicationServices.SetAdvancedSearch("x_UserID_Edit", "")
            CompanyApplicationServices.SetAdvancedSearch("x_Date_Edit", "")
        End Sub

        ' Restore all search parameters
        Sub RestoreSearchParms()
            ' Restoring from Session happens only when the request carried no search values. For
            ' IsActive and IsPaid, a value blocks restoring only when it differs from what the
            ' field's GetAdvancedSearch("SearchValue") returns. Operators are not checked, so a
            ' request carrying only a z_ operator still restores, and the Session operator
            ' replaces it.
            Dim bRestore As Boolean = True
            If ew_NotEmpty(CompanyApplicationServices.CompanyID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue2) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue2) Then bRestore = False
            If Not ew_SameStr(CompanyApplicationServices.IsActive.AdvancedSearch.SearchValue, CompanyApplicationServices.IsActive.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.Price.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.CurrencyID.AdvancedSearch.SearchValue) Then bRestore = False
            If Not ew_SameStr(CompanyApplicationServices.IsPaid.AdvancedSearch.SearchValue, CompanyApplicationServices.IsPaid.GetAdvancedSearch("SearchValue")) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.PayDate.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.zEmail.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.Notes.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.UserID_Add.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.Date_Add.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.UserID_Edit.AdvancedSearch.SearchValue) Then bRestore = False
            If ew_NotEmpty(CompanyApplicationServices.Date_Edit.AdvancedSearch.SearchValue) Then bRestore = False
            ' Page_Main uses this flag to move back to the first record when the criteria are
            ' new, not restored from Session.
            RestoreSearch = bRestore
            If bRestore Then

                ' Restore advanced search values
                GetSearchParm(CompanyApplicationServices.CompanyID)
                ' All sixteen search fields get their five values back from Session, and
                ' AdvancedSearchWhere then rebuilds the same SQL from them.
                GetSearchParm(CompanyApplicationServices.ApplicationID)
                GetSearchParm(CompanyApplicationServices.ApplicationServiceID)
                GetSearchParm(CompanyApplicationServices.FromDate)
                GetSearchParm(CompanyApplicationServices.ToDate)
                GetSearchParm(CompanyApplicationServices.IsActive)
                GetSearchParm(CompanyApplicationServices.Price)
                GetSearchParm(CompanyApplicationServices.CurrencyID)
                GetSearchParm(CompanyApplicationServices.IsPaid)
                GetSearchParm(CompanyApplicationServices.PayDate)
                GetSearchParm(CompanyApplicationServices.zEmail)
                GetSearchParm(CompanyApplicationServices.Notes)
                GetSearchParm(CompanyApplicationServices.UserID_Add)
                GetSearchParm(CompanyApplicationServices.Date_Add)
                GetSearchParm(CompanyApplicationServices.UserID_Edit)
                GetSearchParm(CompanyApplicationServices.Date_Edit)
            End If
        End Sub

        ' Set up sort parameters
        Sub SetUpSortOrder()

            ' Check for "order" parameter
            If ew_Get("order") <> "" Then
                ' The sort field and direction come from the query string. UpdateSort is offered
                ' eight fields; Price, CurrencyID, PayDate, Notes and the add and edit audit
                ' fields cannot be sorted here. A new sort sends paging back to the first record.
                CompanyApplicationServices.CurrentOrder = ew_Get("order")
                CompanyApplicationServices.CurrentOrderType = ew_Get("ordertype")
                ' Field CompanyID
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.CompanyID)
                ' Field ApplicationID
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.ApplicationID)
                ' Field ApplicationServiceID
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.ApplicationServiceID)
                ' Field FromDate
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.FromDate)
                ' Field ToDate
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.ToDate)
                ' Field IsActive
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.IsActive)
                ' Field IsPaid
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.IsPaid)
                ' Field Email
                CompanyApplicationServices.UpdateSort(CompanyApplicationServices.zEmail)
                CompanyApplicationServices.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        ' Load sort order parameters
        Sub LoadSortOrder()
            ' The table's default SqlOrderBy is copied into Session only when no order is stored
            ' there yet, so a user-chosen sort is kept.
            Dim sOrderBy As String = CompanyApplicationServices.SessionOrderBy
            If sOrderBy = "" Then
                If CompanyApplicationServices.SqlOrderBy <> "" Then
                    sOrderBy = CompanyApplicationServices.SqlOrderBy
                    CompanyApplicationServices.SessionOrderBy = sOrderBy
                End If
            End If
        End Sub

        ' Reset command
        ' - cmd=reset (Reset search parameters)
        ' - cmd=resetall (Reset search and master/detail parameters)
        ' - cmd=resetsort (Reset sort parameters)
        Sub ResetCmd()

            ' Check if reset command
            If ew_Get("cmd") <> "" Then

                ' Reset search criteria
                Dim sCmd As String = ew_Get("cmd")
                ' "reset" and "resetall" are both handled by clearing all search criteria.
                If ew_SameText(sCmd, "reset") OrElse ew_SameText(sCmd, "resetall") Then
                    ResetSearchParms()
                End If

                ' Reset sorting order
                If ew_SameText(sCmd, "resetsort") Then
                    ' Sorting is cleared both in Session and on the same eight sortable fields
                    ' that SetUpSortOrder updates.
                    Dim sOrderBy As String = ""
                    CompanyApplicationServices.SessionOrderBy = sOrderBy
                    CompanyApplicationServices.CompanyID.Sort = ""
                    CompanyApplicationServices.ApplicationID.Sort = ""
                    CompanyApplicationServices.ApplicationServiceID.Sort = ""
                    CompanyApplicationServices.FromDate.Sort = ""
                    CompanyApplicationServices.ToDate.Sort = ""
                    CompanyApplicationServices.IsActive.Sort = ""
                    CompanyApplicationServices.IsPaid.Sort = ""
                    CompanyApplicationServices.zEmail.Sort = ""
                End If

                ' Reset start position
                StartRec = 1
                ' Any non-empty "cmd", even one not recognised above, returns paging to the first
                ' record.
                CompanyApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

#End Region

#Region "Page class"

        ' Row Count
        Public RecCnt, EditRowCnt, RowCnt As Integer
        ''' <summary>
        ''' These counters and the row key hold per-row and per-page state for code that renders the
        ''' rows.
        ''' </summary>
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public RowAction As String = ""
        Public RowOldKey As String = "" ' Row old key (for copy)
        Public RecPerRow As Integer
        Public ColCnt As Integer

        ' Master/Detail
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public MasterRecordExists As Boolean

        ' Options
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public MultiSelectKey As String
        ''' <summary>
        ''' RestoreSearch is set by RestoreSearchParms and read by Page_Main to decide whether
        ''' paging restarts at record 1.
        ''' </summary>
        Public RestoreSearch As Boolean
        Public x__Priv As Integer

        ' Result
        Public Recordset As System.Data.SqlClient.SqlDataReader
        Public OldRecordset As System.Data.SqlClient.SqlDataReader

        ' Paging
        Public DisplayRecs As Integer
        ''' <summary>
        ''' StartRec is the 1-based number of the first record on the page. DisplayRecs is the page
        ''' size, with -1 meaning all records. TotalRecs is -1 when LoadRecordset could not count.
        ''' SearchWhere holds the combined search criteria.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public Pager As Object
        Public SearchWhere As String

        ' Set up list options
        Sub SetupListOptions()
            ' Four per-row options are added, all placed to the right of the row and shown
            ' according to the user's permissions. Their keys must match the names
            ' RenderListOptions looks up, and their link bodies are filled later, one row at a
            ' time.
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

            ' "detail_CompanyApplicationServices_Archive"
            oListOpt = ListOptions.Add("detail_CompanyApplicationServices_Archive")
            oListOpt.CssStyle = "white-space: nowrap;"
            ' Shown, as RenderListOptions fills it, only when the archive table may be listed.
            oListOpt.Visible = Security.AllowList("CompanyApplicationServices_Archive")
            oListOpt.OnLeft = False

            ' Call ListOptions_Load event
            ListOptions_Load()
        End Sub

        ' Render list options
        Sub RenderListOptions()
            ' This reads the per-row ViewUrl, EditUrl and DeleteUrl, so RenderRow must run for the
            ' same row first. A body is filled only when the permission holds and the option is
            ' still visible.
            ListOptions.LoadDefault()
            Dim sDetailLink As String
            Dim oListOpt As cListOption

            ' "view"
            If Security.CanView AndAlso ListOptions.GetItem("view").Visible Then
                ListOptions.GetItem("view").Body = "<a class=""ewRowLink"" href=""" & ViewUrl & """>" & Language.Phrase("ViewLink") & "</a>"
            End If

            ' "edit"
            If Security.CanEdit AndAlso ListOptions.GetItem("edit").Visible Then
                oListOpt = ListOptions.GetItem("edit")
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & EditUrl & """>" & Language.Phrase("EditLink") & "</a>"
            End If

            ' "delete"
            If Security.CanDelete AndAlso ListOptions.GetItem("delete").Visible Then
                ListOptions.GetItem("delete").Body = "<a class=""ewRowLink"" href=""" & DeleteUrl & """>" & Language.Phrase("DeleteLink") & "</a>"
            End If

            ' "detail_CompanyApplicationServices_Archive"
            oListOpt = ListOptions.GetItem("detail_CompanyApplicationServices_Archive")
            If Security.AllowList("CompanyApplicationServices_Archive") Then
                oListOpt.Body = Language.Phrase("DetailLink") & Language.TablePhrase("CompanyApplicationServices_Archive", "TblCaption")
                ' The caption text is wrapped in a link to the archive list for this row, passing
                ' the row's ComAppServ_ID URL-encoded. When the archive table allows detail
                ' editing and both edit permissions hold, an edit link is appended after a line
                ' break.
                oListOpt.Body = "<a class=""ewRowLink"" href=""" & "CompanyApplicationServices_Archivelist.aspx?showmaster=CompanyApplicationServices" & "&ComAppServ_ID=" & ew_UrlEncode(CompanyApplicationServices.ComAppServ_ID.CurrentValue) & """>" & oListOpt.Body & "</a>"
                sDetailLink = ""
                If CompanyApplicationServices_Archive.DetailEdit AndAlso Security.CanEdit AndAlso Security.AllowEdit("CompanyApplicationServices_Archive") Then
                    sDetailLink = sDetailLink & "<a class=""ewRowLink"" href=""" & CompanyApplicationServices.GetEditUrl("showdetail=CompanyApplicationServices_Archive") & """>" & Language.Phrase("EditLink") & "</a>&nbsp;"
                End If
                If ew_NotEmpty(sDetailLink) Then
                    oListOpt.Body &= "<br />" & sDetailLink
                End If
            End If

            ' Call ListOptions_Rendered event
            RenderListOptionsExt()
            ' RenderListOptionsExt runs before the ListOptions_Rendered hook, so the hook sees any
            ' bodies the extension sets.
            ListOptions_Rendered()
        End Sub

        ' Render list options (extended codes)
        Sub RenderListOptionsExt()

        End Sub

        ' Set up starting record parameters
        Sub SetUpStartRec()
            ' A page size of zero would make the divisions below fail, so nothing is done.
            ' TotalRecs should already hold the count from LoadRecordset, because the last-page
            ' arithmetic uses it.
            If DisplayRecs = 0 Then Exit Sub
            If IsPageRequest() Then ' Validate request
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then ' Check for "start" parameter
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    CompanyApplicationServices.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim PageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' For example, with 20 per page and 95 records, pageno 3 gives 41. pageno 10
                    ' gives 181, which is clamped to ((95-1)\20)*20+1 = 81, the first record of
                    ' the last page. pageno 0 gives -19, which becomes 1.
                    StartRec = (PageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    CompanyApplicationServices.StartRecordNumber = StartRec
                End If
            End If
            ' Whatever the request said, the value is reread from Session and then normalised, so
            ' a stale stored start is corrected too.
            StartRec = CompanyApplicationServices.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                CompanyApplicationServices.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                ' With 95 records and 20 per page, a stored start of 120 moves to 81. With zero
                ' records the expression gives 1, because -1\20 is 0.
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                CompanyApplicationServices.StartRecordNumber = StartRec
            ElseIf (StartRec - 1) Mod DisplayRecs <> 0 Then
                ' A start that is not on a page boundary is rounded down. For example, 45 with 20
                ' per page becomes 41.
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                CompanyApplicationServices.StartRecordNumber = StartRec
            End If
        End Sub

        ' Load search values for validation
        Sub LoadSearchValues()
            ' Search input is read from the query string. Most fields take only a value and an
            ' operator, while FromDate and ToDate also take a condition, a second value and a
            ' second operator, which allows range searches.
            CompanyApplicationServices.CompanyID.AdvancedSearch.SearchValue = ew_Get("x_CompanyID")
            CompanyApplicationServices.CompanyID.AdvancedSearch.SearchOperator = ew_Get("z_CompanyID")
            CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue = ew_Get("x_ApplicationID")
            CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchOperator = ew_Get("z_ApplicationID")
            CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue = ew_Get("x_ApplicationServiceID")
            CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchOperator = ew_Get("z_ApplicationServiceID")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue = ew_Get("x_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchOperator = ew_Get("z_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchCondition = ew_Get("v_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue2 = ew_Get("y_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchOperator2 = ew_Get("w_FromDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue = ew_Get("x_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchOperator = ew_Get("z_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchCondition = ew_Get("v_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue2 = ew_Get("y_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchOperator2 = ew_Get("w_ToDate")
            CompanyApplicationServices.IsActive.AdvancedSearch.SearchValue = ew_Get("x_IsActive")
            CompanyApplicationServices.IsActive.AdvancedSearch.SearchOperator = ew_Get("z_IsActive")
            CompanyApplicationServices.Price.AdvancedSearch.SearchValue = ew_Get("x_Price")
            CompanyApplicationServices.Price.AdvancedSearch.SearchOperator = ew_Get("z_Price")
            CompanyApplicationServices.CurrencyID.AdvancedSearch.SearchValue = ew_Get("x_CurrencyID")
            CompanyApplicationServices.CurrencyID.AdvancedSearch.SearchOperator = ew_Get("z_CurrencyID")
            CompanyApplicationServices.IsPaid.AdvancedSearch.SearchValue = ew_Get("x_IsPaid")
            CompanyApplicationServices.IsPaid.AdvancedSearch.SearchOperator = ew_Get("z_IsPaid")
            CompanyApplicationServices.PayDate.AdvancedSearch.SearchValue = ew_Get("x_PayDate")
            CompanyApplicationServices.PayDate.AdvancedSearch.SearchOperator = ew_Get("z_PayDate")
            CompanyApplicationServices.zEmail.AdvancedSearch.SearchValue = ew_Get("x_zEmail")
            CompanyApplicationServices.zEmail.AdvancedSearch.SearchOperator = ew_Get("z_zEmail")
            CompanyApplicationServices.Notes.AdvancedSearch.SearchValue = ew_Get("x_Notes")
            CompanyApplicationServices.Notes.AdvancedSearch.SearchOperator = ew_Get("z_Notes")
            CompanyApplicationServices.UserID_Add.AdvancedSearch.SearchValue = ew_Get("x_UserID_Add")
            CompanyApplicationServices.UserID_Add.AdvancedSearch.SearchOperator = ew_Get("z_UserID_Add")
            CompanyApplicationServices.Date_Add.AdvancedSearch.SearchValue = ew_Get("x_Date_Add")
            CompanyApplicationServices.Date_Add.AdvancedSearch.SearchOperator = ew_Get("z_Date_Add")
            CompanyApplicationServices.UserID_Edit.AdvancedSearch.SearchValue = ew_Get("x_UserID_Edit")
            CompanyApplicationServices.UserID_Edit.AdvancedSearch.SearchOperator = ew_Get("z_UserID_Edit")
            CompanyApplicationServices.Date_Edit.AdvancedSearch.SearchValue = ew_Get("x_Date_Edit")
            CompanyApplicationServices.Date_Edit.AdvancedSearch.SearchOperator = ew_Get("z_Date_Edit")
        End Sub

        ' Load recordset
        Function LoadRecordset() As System.Data.SqlClient.SqlDataReader
            Dim rs As System.Data.SqlClient.SqlDataReader

            ' Call Recordset Selecting event
            Dim sFilter As String = CompanyApplicationServices.CurrentFilter
            ' The Recordset_Selecting hook may rewrite the filter ByRef, and its result is stored
            ' back before ListSQL is read.
            CompanyApplicationServices.Recordset_Selecting(sFilter)
            CompanyApplicationServices.CurrentFilter = sFilter

            ' Load List page SQL
            Dim sSql As String = CompanyApplicationServices.ListSQL

            ' Load recordset
            TotalRecs = -1
            Try
                Dim sCntSql As String = CompanyApplicationServices.SelectCountSQL
                ' Any error while counting is swallowed and leaves TotalRecs at -1, meaning
                ' unknown.
                TotalRecs = CInt(Conn.ExecuteScalar(sCntSql))
            Catch
                TotalRecs = -1
            End Try
            rs = Conn.GetDataReader(sSql)
            ' When the count failed but rows exist, the reader is read to the end to count them.
            ' It is then closed and the query run again, because a SqlDataReader only moves
            ' forward. If the count failed and there are no rows, TotalRecs stays -1.
            If TotalRecs < 0 AndAlso rs IsNot Nothing AndAlso rs.HasRows Then
                TotalRecs = 0
                While rs.Read()
                    TotalRecs += 1
                End While
                rs.Close()
                rs = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            CompanyApplicationServices.Recordset_Selected(rs)
            ' The caller owns the returned reader and is responsible for closing it.
            ' Recordset_Selected has already seen it.
            Return rs
        End Function

        ' Load row based on key values
        Function LoadRow() As Boolean
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            ' The key filter may be changed ByRef by the Row_Selecting hook before it becomes
            ' CurrentFilter.
            Dim sFilter As String = CompanyApplicationServices.KeyFilter

            ' Call Row Selecting event
            CompanyApplicationServices.Row_Selecting(sFilter)
            CompanyApplicationServices.CurrentFilter = sFilter
            Dim sSql As String = CompanyApplicationServices.SQL
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' The Finally block closes the temporary reader on every path, including both
                ' early returns. Any exception, for example a failed query, gives False.
                If Not dr.Read() Then
                    Return False
                Else
                    LoadRowValues(dr)
                End If
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return True
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves all field values unchanged. The Row_Selected hook may modify
            ' the row dictionary before its values are copied into the fields.
            If dr Is Nothing Then Exit Sub
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            CompanyApplicationServices.Row_Selected(row)
            CompanyApplicationServices.ComAppServ_ID.DbValue = row("ComAppServ_ID")
            CompanyApplicationServices.CompanyID.DbValue = row("CompanyID")
            CompanyApplicationServices.ApplicationID.DbValue = row("ApplicationID")
            CompanyApplicationServices.ApplicationServiceID.DbValue = row("ApplicationServiceID")
            CompanyApplicationServices.FromDate.DbValue = row("FromDate")
            CompanyApplicationServices.ToDate.DbValue = row("ToDate")
            ' Both Boolean columns are stored as the strings "1" or "0", which RenderRow compares
            ' against "1". The Email column is loaded into the field named zEmail.
            CompanyApplicationServices.IsActive.DbValue = IIf(ew_ConvertToBool(row("IsActive")), "1", "0")
            CompanyApplicationServices.Price.DbValue = row("Price")
            CompanyApplicationServices.CurrencyID.DbValue = row("CurrencyID")
            CompanyApplicationServices.IsPaid.DbValue = IIf(ew_ConvertToBool(row("IsPaid")), "1", "0")
            CompanyApplicationServices.PayDate.DbValue = row("PayDate")
            CompanyApplicationServices.zEmail.DbValue = row("Email")
            CompanyApplicationServices.Notes.DbValue = row("Notes")
            CompanyApplicationServices.UserID_Add.DbValue = row("UserID_Add")
            CompanyApplicationServices.Date_Add.DbValue = row("Date_Add")
            CompanyApplicationServices.UserID_Edit.DbValue = row("UserID_Edit")
            CompanyApplicationServices.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Load old record
        Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key comes from Session through GetKey. When it is missing, no query runs and
            ' OldRecordset is set to Nothing.
            If ew_NotEmpty(CompanyApplicationServices.GetKey("ComAppServ_ID")) Then
                CompanyApplicationServices.ComAppServ_ID.CurrentValue = CompanyApplicationServices.GetKey("ComAppServ_ID") ' ComAppServ_ID
            Else
                bValidKey = False
            End If
            If bValidKey Then
                CompanyApplicationServices.CurrentFilter = CompanyApplicationServices.KeyFilter
                Dim sSql As String = CompanyApplicationServices.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                ' The method returns True only when the key is present and a matching row was
                ' read. The final return is reached only with a missing key, so it yields False.
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read() Then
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
        Sub RenderRow()

            ' Initialize URLs
            ViewUrl = CompanyApplicationServices.ViewUrl
            ' The per-row URLs are copied from the table object for the current row, which
            ' RenderListOptions then uses to build its links.
            EditUrl = CompanyApplicationServices.EditUrl
            InlineEditUrl = CompanyApplicationServices.InlineEditUrl
            CopyUrl = CompanyApplicationServices.CopyUrl
            InlineCopyUrl = CompanyApplicationServices.InlineCopyUrl
            DeleteUrl = CompanyApplicationServices.DeleteUrl

            ' Call Row_Rendering event
            CompanyApplicationServices.Row_Rendering()

            If CompanyApplicationServices.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' CompanyID
                If ew_NotEmpty(CompanyApplicationServices.CompanyID.CurrentValue) Then
                    ' For a non-empty ID, the display column is read from the related table. For
                    ' example, CompanyID 5 gives "SELECT [Name_Unused] FROM [dbo].[Company] WHERE
                    ' ([CompanyID] = 5) ORDER BY [Name_Unused] Asc". The first row's value is
                    ' shown, the raw ID is shown when nothing matches, and an empty ID shows
                    ' DBNull. Each temporary reader is closed before the next lookup opens one.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(CompanyApplicationServices.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        CompanyApplicationServices.CompanyID.ViewValue = CompanyApplicationServices.CompanyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.CompanyID.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.CompanyID.ViewCustomAttributes = ""

                ' ApplicationID
                If ew_NotEmpty(CompanyApplicationServices.ApplicationID.CurrentValue) Then
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(CompanyApplicationServices.ApplicationID.CurrentValue) & ""
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        CompanyApplicationServices.ApplicationID.ViewValue = CompanyApplicationServices.ApplicationID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.ApplicationID.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.ApplicationID.ViewCustomAttributes = ""

                ' ApplicationServiceID
                If ew_NotEmpty(CompanyApplicationServices.ApplicationServiceID.CurrentValue) Then
                    sFilterWrk = "[ApplicationServiceID] = " & ew_AdjustSql(CompanyApplicationServices.ApplicationServiceID.CurrentValue) & ""
                    ' This lookup and the two Users lookups below have no ORDER BY, so when
                    ' several rows match, which one is shown depends on the database.
                    sSqlWrk = "SELECT [ServiceName] FROM [dbo].[ApplicationServices]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.ApplicationServiceID.ViewValue = drWrk("ServiceName")
                    Else
                        CompanyApplicationServices.ApplicationServiceID.ViewValue = CompanyApplicationServices.ApplicationServiceID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.ApplicationServiceID.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.ApplicationServiceID.ViewCustomAttributes = ""

                ' FromDate
                CompanyApplicationServices.FromDate.ViewValue = CompanyApplicationServices.FromDate.CurrentValue
                ' The three date fields use format code 7, while Date_Add and Date_Edit further
                ' down use format code 11.
                CompanyApplicationServices.FromDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices.FromDate.ViewValue, 7)
                CompanyApplicationServices.FromDate.ViewCustomAttributes = ""

                ' ToDate
                CompanyApplicationServices.ToDate.ViewValue = CompanyApplicationServices.ToDate.CurrentValue
                CompanyApplicationServices.ToDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices.ToDate.ViewValue, 7)
                CompanyApplicationServices.ToDate.ViewCustomAttributes = ""

                ' IsActive
                If Convert.ToString(CompanyApplicationServices.IsActive.CurrentValue) = "1" Then
                    ' Only the string "1" counts as set and shows the field's first tag caption,
                    ' or "Y" if that caption is empty. Any other value, including an empty one,
                    ' shows the second caption or "N". IsPaid below follows the same rule.
                    CompanyApplicationServices.IsActive.ViewValue = IIf(CompanyApplicationServices.IsActive.FldTagCaption(1) <> "", CompanyApplicationServices.IsActive.FldTagCaption(1), "Y")
                Else
                    CompanyApplicationServices.IsActive.ViewValue = IIf(CompanyApplicationServices.IsActive.FldTagCaption(2) <> "", CompanyApplicationServices.IsActive.FldTagCaption(2), "N")
                End If
                CompanyApplicationServices.IsActive.ViewCustomAttributes = ""

                ' Price
                CompanyApplicationServices.Price.ViewValue = CompanyApplicationServices.Price.CurrentValue
                CompanyApplicationServices.Price.ViewCustomAttributes = ""

                ' CurrencyID
                If ew_NotEmpty(CompanyApplicationServices.CurrencyID.CurrentValue) Then
                    sFilterWrk = "[CurrencyID] = " & ew_AdjustSql(CompanyApplicationServices.CurrencyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Currency]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.CurrencyID.ViewValue = drWrk("Name_Unused")
                    Else
                        CompanyApplicationServices.CurrencyID.ViewValue = CompanyApplicationServices.CurrencyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.CurrencyID.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.CurrencyID.ViewCustomAttributes = ""

                ' IsPaid
                If Convert.ToString(CompanyApplicationServices.IsPaid.CurrentValue) = "1" Then
                    CompanyApplicationServices.IsPaid.ViewValue = IIf(CompanyApplicationServices.IsPaid.FldTagCaption(1) <> "", CompanyApplicationServices.IsPaid.FldTagCaption(1), "Y")
                Else
                    CompanyApplicationServices.IsPaid.ViewValue = IIf(CompanyApplicationServices.IsPaid.FldTagCaption(2) <> "", CompanyApplicationServices.IsPaid.FldTagCaption(2), "N")
                End If
                CompanyApplicationServices.IsPaid.ViewCustomAttributes = ""

                ' PayDate
                CompanyApplicationServices.PayDate.ViewValue = CompanyApplicationServices.PayDate.CurrentValue
                CompanyApplicationServices.PayDate.ViewValue = ew_FormatDateTime(CompanyApplicationServices.PayDate.ViewValue, 7)
                CompanyApplicationServices.PayDate.ViewCustomAttributes = ""

                ' Email
                CompanyApplicationServices.zEmail.ViewValue = CompanyApplicationServices.zEmail.CurrentValue
                CompanyApplicationServices.zEmail.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(CompanyApplicationServices.UserID_Add.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyApplicationServices.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        CompanyApplicationServices.UserID_Add.ViewValue = CompanyApplicationServices.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.UserID_Add.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                CompanyApplicationServices.Date_Add.ViewValue = CompanyApplicationServices.Date_Add.CurrentValue
                CompanyApplicationServices.Date_Add.ViewValue = ew_FormatDateTime(CompanyApplicationServices.Date_Add.ViewValue, 11)
                CompanyApplicationServices.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(CompanyApplicationServices.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(CompanyApplicationServices.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        CompanyApplicationServices.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        CompanyApplicationServices.UserID_Edit.ViewValue = CompanyApplicationServices.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    CompanyApplicationServices.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                CompanyApplicationServices.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                CompanyApplicationServices.Date_Edit.ViewValue = CompanyApplicationServices.Date_Edit.CurrentValue
                CompanyApplicationServices.Date_Edit.ViewValue = ew_FormatDateTime(CompanyApplicationServices.Date_Edit.ViewValue, 11)
                CompanyApplicationServices.Date_Edit.ViewCustomAttributes = ""

                ' CompanyID
                CompanyApplicationServices.CompanyID.LinkCustomAttributes = ""
                ' Link attributes, href and tooltip are reset for the same eight fields that can
                ' be sorted.
                CompanyApplicationServices.CompanyID.HrefValue = ""
                CompanyApplicationServices.CompanyID.TooltipValue = ""

                ' ApplicationID
                CompanyApplicationServices.ApplicationID.LinkCustomAttributes = ""
                CompanyApplicationServices.ApplicationID.HrefValue = ""
                CompanyApplicationServices.ApplicationID.TooltipValue = ""

                ' ApplicationServiceID
                CompanyApplicationServices.ApplicationServiceID.LinkCustomAttributes = ""
                CompanyApplicationServices.ApplicationServiceID.HrefValue = ""
                CompanyApplicationServices.ApplicationServiceID.TooltipValue = ""

                ' FromDate
                CompanyApplicationServices.FromDate.LinkCustomAttributes = ""
                CompanyApplicationServices.FromDate.HrefValue = ""
                CompanyApplicationServices.FromDate.TooltipValue = ""

                ' ToDate
                CompanyApplicationServices.ToDate.LinkCustomAttributes = ""
                CompanyApplicationServices.ToDate.HrefValue = ""
                CompanyApplicationServices.ToDate.TooltipValue = ""

                ' IsActive
                CompanyApplicationServices.IsActive.LinkCustomAttributes = ""
                CompanyApplicationServices.IsActive.HrefValue = ""
                CompanyApplicationServices.IsActive.TooltipValue = ""

                ' IsPaid
                CompanyApplicationServices.IsPaid.LinkCustomAttributes = ""
                CompanyApplicationServices.IsPaid.HrefValue = ""
                CompanyApplicationServices.IsPaid.TooltipValue = ""

                ' Email
                CompanyApplicationServices.zEmail.LinkCustomAttributes = ""
                CompanyApplicationServices.zEmail.HrefValue = ""
                CompanyApplicationServices.zEmail.TooltipValue = ""

            ElseIf CompanyApplicationServices.RowType = EW_ROWTYPE_SEARCH Then ' Search row

                ' CompanyID
                CompanyApplicationServices.CompanyID.EditCustomAttributes = ""
                ' The company dropdown lists every company by name. A placeholder entry with an
                ' empty value and the "PleaseSelect" phrase is inserted at position 0 of the list.
                sFilterWrk = ""
                sSqlWrk = "SELECT [CompanyID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Company]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary)
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CompanyApplicationServices.CompanyID.EditValue = alwrk

                ' ApplicationID
                CompanyApplicationServices.ApplicationID.EditCustomAttributes = ""
                ' The list holds only the application matching the current numeric search value.
                ' With an empty or non-numeric value, "0=1" returns no rows and only the
                ' placeholder remains.
                If Convert.ToString(CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue) = "" OrElse Not IsNumeric(CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue) Then
                    sFilterWrk = "0=1"
                Else
                    sFilterWrk = "[ApplicationID] = " & ew_AdjustSql(CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue) & ""
                End If
                sSqlWrk = "SELECT [ApplicationID], [ApplicationName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Application]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary)
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CompanyApplicationServices.ApplicationID.EditValue = alwrk

                ' ApplicationServiceID
                CompanyApplicationServices.ApplicationServiceID.EditCustomAttributes = ""
                If Convert.ToString(CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue) = "" OrElse Not IsNumeric(CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue) Then
                    sFilterWrk = "0=1"
                Else
                    sFilterWrk = "[ApplicationServiceID] = " & ew_AdjustSql(CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue) & ""
                End If
                ' This list is filtered the same way. Its rows also carry ApplicationID as
                ' SelectFilterFld, and its placeholder gets a third entry to match.
                sSqlWrk = "SELECT [ApplicationServiceID], [ServiceName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], [ApplicationID] AS [SelectFilterFld] FROM [dbo].[ApplicationServices]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary)
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("2", "")
                CompanyApplicationServices.ApplicationServiceID.EditValue = alwrk

                ' FromDate
                CompanyApplicationServices.FromDate.EditCustomAttributes = ""
                ' FromDate and ToDate each expose two edit values, the two ends of a range search.
                CompanyApplicationServices.FromDate.EditValue = CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue
                CompanyApplicationServices.FromDate.EditCustomAttributes = ""
                CompanyApplicationServices.FromDate.EditValue2 = CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue2

                ' ToDate
                CompanyApplicationServices.ToDate.EditCustomAttributes = ""
                CompanyApplicationServices.ToDate.EditValue = CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue
                CompanyApplicationServices.ToDate.EditCustomAttributes = ""
                CompanyApplicationServices.ToDate.EditValue2 = CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue2

                ' IsActive
                CompanyApplicationServices.IsActive.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New System.Collections.Specialized.OrderedDictionary
                ' The two options are "1" and "0", shown with the field's tag captions or "Yes"
                ' and "No". Unlike the lookup lists, there is no placeholder. IsPaid below is
                ' built the same way.
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(CompanyApplicationServices.IsActive.FldTagCaption(1)), CompanyApplicationServices.IsActive.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New System.Collections.Specialized.OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(CompanyApplicationServices.IsActive.FldTagCaption(2)), CompanyApplicationServices.IsActive.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                CompanyApplicationServices.IsActive.EditValue = alwrk

                ' IsPaid
                CompanyApplicationServices.IsPaid.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New System.Collections.Specialized.OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(CompanyApplicationServices.IsPaid.FldTagCaption(1)), CompanyApplicationServices.IsPaid.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New System.Collections.Specialized.OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(CompanyApplicationServices.IsPaid.FldTagCaption(2)), CompanyApplicationServices.IsPaid.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                CompanyApplicationServices.IsPaid.EditValue = alwrk

                ' Email
                CompanyApplicationServices.zEmail.EditCustomAttributes = ""
                ' The Email search value is HTML-encoded before it becomes the edit value.
                CompanyApplicationServices.zEmail.EditValue = ew_HtmlEncode(CompanyApplicationServices.zEmail.AdvancedSearch.SearchValue)
            End If
            If CompanyApplicationServices.RowType = EW_ROWTYPE_ADD OrElse _
                 CompanyApplicationServices.RowType = EW_ROWTYPE_EDIT OrElse _
                 CompanyApplicationServices.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                ' Field titles are set up for add, edit and search rows, not for view rows.
                CompanyApplicationServices.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If CompanyApplicationServices.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered is skipped only for aggregate-init rows.
                CompanyApplicationServices.Row_Rendered()
            End If
        End Sub

#End Region

#Region "Page Advanced Search class"

        ' Validate search
        Function ValidateSearch() As Boolean

            ' Initialize
            gsSearchError = ""

            ' Check field name 'FromDate' first before field var 'x_FromDate'
            If Not ew_CheckEuroDate(Convert.ToString(CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue)) Then
                ' Both values of FromDate and ToDate must pass ew_CheckEuroDate. Each failure
                ' appends that field's error message to gsSearchError.
                ew_AddMessage(gsSearchError, CompanyApplicationServices.FromDate.FldErrMsg)
            End If
            If Not ew_CheckEuroDate(Convert.ToString(CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue2)) Then
                ew_AddMessage(gsSearchError, CompanyApplicationServices.FromDate.FldErrMsg)
            End If

            ' Check field name 'ToDate' first before field var 'x_ToDate'
            If Not ew_CheckEuroDate(Convert.ToString(CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue)) Then
                ew_AddMessage(gsSearchError, CompanyApplicationServices.ToDate.FldErrMsg)
            End If
            If Not ew_CheckEuroDate(Convert.ToString(CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue2)) Then
                ew_AddMessage(gsSearchError, CompanyApplicationServices.ToDate.FldErrMsg)
            End If

            ' Call Form Custom Validate event
            Dim sFormCustomError As String
            ' Because of AndAlso, Form_CustomValidate runs only when the date checks passed.
            ' Whatever custom error text it returns is appended, and a False result makes
            ' Page_Main report gsSearchError as a failure message.
            Dim bValidateSearch As Boolean = ew_Empty(gsSearchError)
            sFormCustomError = ""
            bValidateSearch = bValidateSearch AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsSearchError, sFormCustomError)
            Return bValidateSearch
        End Function

        ' Load advanced search
        Sub LoadAdvancedSearch()
            ' Only values, conditions and second values are loaded from Session here, not
            ' operators. Page_Main restores through RestoreSearchParms instead.
            CompanyApplicationServices.CompanyID.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_CompanyID")
            CompanyApplicationServices.ApplicationID.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_ApplicationID")
            CompanyApplicationServices.ApplicationServiceID.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_ApplicationServiceID")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchCondition = CompanyApplicationServices.GetAdvancedSearch("v_FromDate")
            CompanyApplicationServices.FromDate.AdvancedSearch.SearchValue2 = CompanyApplicationServices.GetAdvancedSearch("y_FromDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchCondition = CompanyApplicationServices.GetAdvancedSearch("v_ToDate")
            CompanyApplicationServices.ToDate.AdvancedSearch.SearchValue2 = CompanyApplicationServices.GetAdvancedSearch("y_ToDate")
            CompanyApplicationServices.IsActive.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_IsActive")
            CompanyApplicationServices.Price.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_Price")
            CompanyApplicationServices.CurrencyID.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_CurrencyID")
            CompanyApplicationServices.IsPaid.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_IsPaid")
            CompanyApplicationServices.PayDate.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_PayDate")
            CompanyApplicationServices.zEmail.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_zEmail")
            CompanyApplicationServices.Notes.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_Notes")
            CompanyApplicationServices.UserID_Add.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_UserID_Add")
            CompanyApplicationServices.Date_Add.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_Date_Add")
            CompanyApplicationServices.UserID_Edit.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_UserID_Edit")
            CompanyApplicationServices.Date_Edit.AdvancedSearch.SearchValue = CompanyApplicationServices.GetAdvancedSearch("x_Date_Edit")
        End Sub

#End Region

#Region "Export methods"

        ' Set up export options
        Sub SetupExportOptions()
            ' Of the eight export links, only the printer-friendly one is visible. The e-mail link
            ' runs a client-side dialog bound to the form "fCompanyApplicationServiceslist".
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
            oListOpt.Body = "<a name=""emf_CompanyApplicationServices"" id=""emf_CompanyApplicationServices"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_CompanyApplicationServices',hdr:ewLanguage.Phrase('ExportToEmail'),f:ew_GetForm('fCompanyApplicationServiceslist'),sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            oListOpt.Visible = False

            ' Hide options for export
            If ew_NotEmpty(CompanyApplicationServices.Export) OrElse ew_NotEmpty(CompanyApplicationServices.CurrentAction) Then
                ' Any CurrentAction hides the export links here, whereas Page_Main hides options
                ' only for gridadd and gridedit.
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Sub ExportPDF(ByVal html As String)
            ew_DeleteTmpImages()
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

#End Region

        ' Page Load event
        Sub Page_Load()

        End Sub

        ' Page Unload event
        Sub Page_Unload()

        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)

        End Sub

        ' Message Showing event
        Sub Message_Showing(ByRef msg As String, ByVal type As String)

        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)

        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)

        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function

        ' ListOptions Load event
        Sub ListOptions_Load()

        End Sub

        ' ListOptions Rendered event
        Sub ListOptions_Rendered()

        End Sub

    End Class

End Class
