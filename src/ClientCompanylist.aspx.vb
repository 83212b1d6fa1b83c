Partial Public Class ClientCompanylist
    Inherits AspNetMaker9_Travel_System_Centralized

    Public ClientCompany_list As cClientCompany_list

    '
    '  Page Load event
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' CurrentPage is set before Page_Init, which may redirect and end the request.
        ClientCompany_list = New cClientCompany_list(Me)
        CurrentPage = ClientCompany_list

        ' Page init
        ClientCompany_list.Page_Init()

        ' Buffer output
        Response.Buffer = True

        ew_Header(False)

        ' Page main processing
        ClientCompany_list.Page_Main()
    End Sub

    '
    '  Page Unload event
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs)
        ' Dispose runs Page_Terminate with no URL: it closes the connection and the table objects
        ' without a redirect.
        If (ClientCompany_list IsNot Nothing) Then
            ClientCompany_list.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cClientCompany_list
        Inherits AspNetMakerPage
        Implements IDisposable

        '
        ' Constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage ' Parent page
            m_Page = Me
            m_PageID = "list" ' Page ID
            m_PageObjName = "ClientCompany_list" ' Page object name
            m_PageObjTypeName = "cClientCompany_list" ' Page object type name

            ' Language object
            If Language Is Nothing Then
                Language = New cLanguage(Me)
            End If

            ' Table object (ClientCompany)
            If ClientCompany Is Nothing Then
                ClientCompany = New cClientCompany(Me)
            End If

            ' Table object (Users)
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If
            m_TableName = "ClientCompany"

            ' Initialize table object
            m_Table = ClientCompany
            CurrentTable = ClientCompany

            ' Start up export
            ExportPrintUrl = PageUrl & "export=print"
            AddUrl = "ClientCompanyadd.aspx"

            ' Connect to database
            If Conn Is Nothing Then
                Conn = New cConnection
            End If

            ' List options
            ListOptions = New cListOptions

            ' Export options
            ExportOptions = New cListOptions
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()
            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried before the user is sent to the login page; SaveLastUrl
            ' lets the login page come back here.
            If (Not Security.IsLoggedIn()) Then Security.AutoLogin()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If

            ' Load Table level settings
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' Login is checked again once the user level has loaded, and the list right is
            ' required. A redirect ends the response, so nothing below runs on that request.
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If
            If (Not Security.CanList) Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If

            ' Load user ID
            Security.UserID_Loading()
            If (Security.IsLoggedIn()) Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Get export parameters
            If (ew_Get("export") <> "") Then
                ClientCompany.Export = ew_Get("export")
            ElseIf (ew_Post("exporttype") <> "") Then
                ClientCompany.Export = ew_Post("exporttype")
            Else
                ClientCompany.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = ClientCompany.Export ' Get export parameter, used in header
            gsExportFile = ClientCompany.TableVar ' Get export file, used in header

            ' Get grid add count
            Dim gridaddcnt As Integer = ew_ConvertToInt(ew_Get("gridaddcnt"))
            If gridaddcnt > 0 Then
                ClientCompany.GridAddRowCount = gridaddcnt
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
            ' An empty URL runs the same cleanup and unload events without a redirect.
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
            Call Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()

            ' Clean up disposables
            ClientCompany.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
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
            RecRange = 10
            RecCnt = 0
            Dim sFilter As String = ""

            ' Clear master/detail filters
            DbMasterFilter = ""
            DbDetailFilter = ""

            ' Validate request
            If (IsPageRequest()) Then

                ' Set up records per page
                SetUpDisplayRecs()

                ' Handle reset command
                ResetCmd()

                ' Hide list options
                If (ew_NotEmpty(ClientCompany.Export) OrElse ClientCompany.CurrentAction = "gridadd" OrElse ClientCompany.CurrentAction = "gridedit") Then
                    ' Export output and grid add/edit modes show no row links and no export links.
                    ListOptions.HideAllOptions()
                    ExportOptions.HideAllOptions()
                End If

                ' Set up sorting order
                SetUpSortOrder()
            End If

            ' Restore display records
            If (ClientCompany.RecordsPerPage = -1 OrElse ClientCompany.RecordsPerPage > 0) Then
                DisplayRecs = ClientCompany.RecordsPerPage
            Else
                DisplayRecs = 20
            End If

            ' Load sorting order
            LoadSortOrder()
            If (Not Security.CanList) Then
                ' An always-false condition: a user without the list right gets an empty list.
                sFilter = "(0=1)" ' Filter all records
            End If

            ' Add detail filter
            ew_AddFilter(sFilter, DbDetailFilter)

            ' Add search criteria
            ew_AddFilter(sFilter, SearchWhere)

            ' Save session
            ClientCompany.SessionWhere = sFilter
            ClientCompany.CurrentFilter = ""
        End Sub

        '
        ' Set up display records per page
        '
        Public Sub SetUpDisplayRecs()
            Dim sWrk As String = ew_Get("RecPerPage")
            If (sWrk <> "") Then
                ' A number is the page size, "all" becomes -1 and anything else gives 20. A new
                ' page size restarts paging at record 1.
                If (IsNumeric(sWrk)) Then
                    DisplayRecs = ew_ConvertToInt(sWrk)
                Else
                    If (ew_SameText(sWrk, "all")) Then ' Display all records
                        DisplayRecs = -1
                    Else
                        DisplayRecs = 20
                    End If
                End If
                ClientCompany.RecordsPerPage = DisplayRecs ' Save to Session
                StartRec = 1 ' Reset start record counter
                ClientCompany.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up sorting order
        '
        Public Sub SetUpSortOrder()
            If (ew_Get("order") <> "") Then
                ClientCompany.CurrentOrder = ew_Get("order")
                ClientCompany.CurrentOrderType = ew_Get("ordertype")
                ' Each sortable column updates its own sort state from the request's order. A new
                ' order restarts paging at record 1.
                ClientCompany.UpdateSort(ClientCompany.ClientID)
                ClientCompany.UpdateSort(ClientCompany.CompanyID)
                ClientCompany.UpdateSort(ClientCompany.Date_Add)
                ClientCompany.StartRecordNumber = 1 ' Reset start position
            End If
        End Sub

        '
        ' Load sorting order
        '
        Public Sub LoadSortOrder()
            ' With no order in the session, the table's default order is used and saved.
            Dim sOrderBy As String = ClientCompany.SessionOrderBy
            If (sOrderBy = "" AndAlso ClientCompany.SqlOrderBy <> "") Then
                sOrderBy = ClientCompany.SqlOrderBy
                ClientCompany.SessionOrderBy = sOrderBy
            End If
        End Sub

        '
        ' Reset command
        '
        Public Sub ResetCmd()

            ' Check if reset command
            If (ew_Get("cmd") <> "") Then
                Dim sCmd As String = ew_Get("cmd")

                If (ew_SameText(sCmd, "resetsort")) Then
                    ' Reset sorting order
                    Dim sOrderBy As String = ""
                    ClientCompany.SessionOrderBy = sOrderBy
                    ClientCompany.ClientID.Sort = ""
                    ClientCompany.CompanyID.Sort = ""
                    ClientCompany.Date_Add.Sort = ""
                End If

                ' Any "cmd" value sends paging back to the first record.
                StartRec = 1 ' Reset start record counter
                ClientCompany.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Set up list options
        '
        Public Sub SetupListOptions()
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
            ListOptions.LoadDefault()

            ' "view"
            Dim oListOpt As cListOption
            ' A link is written only when the user has the right and the option is not hidden;
            ' LoadDefault gives every row the default bodies first.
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

            ' Call ListOptions_Rendered event
            Call ListOptions_Rendered()
        End Sub

        '
        ' Set up starting record parameters
        '
        Public Sub SetUpStartRec()
            ' The rules below divide by DisplayRecs, so 0 leaves the stored start as it is.
            If (DisplayRecs = 0) Then
                Return
            End If
            If (IsPageRequest()) Then ' Validate request
                If (ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start"))) Then
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    ClientCompany.StartRecordNumber = StartRec
                ElseIf (ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno"))) Then
                    Dim nPageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' A page number becomes its first record: pageno 3 at 20 a page is record 41.
                    StartRec = (nPageNo - 1) * DisplayRecs + 1
                    If (StartRec <= 0) Then
                        StartRec = 1
                    ElseIf (StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1) Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    ClientCompany.StartRecordNumber = StartRec
                End If
            End If

            ' Check if correct start record counter
            StartRec = ClientCompany.StartRecordNumber
            If (StartRec <= 0) Then ' Avoid invalid start record counter
                StartRec = 1 ' Reset start record counter
                ClientCompany.StartRecordNumber = StartRec
            ElseIf (StartRec > TotalRecs) Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to last page first record
                ClientCompany.StartRecordNumber = StartRec
            ElseIf ((StartRec - 1) Mod DisplayRecs <> 0) Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1 ' Point to page boundary
                ClientCompany.StartRecordNumber = StartRec
            End If
        End Sub

        '
        ' Load recordset
        '
        Public Function LoadRecordset() As SqlDataReader
            Dim sFilter As String = ClientCompany.CurrentFilter

            ' Call Recordset Selecting event
            ClientCompany.Recordset_Selecting(sFilter)
            ClientCompany.CurrentFilter = sFilter

            ' Load list page SQL
            Dim sSql As String = ClientCompany.ListSQL

            ' Load recordset
            TotalRecs = -1

            ' Get total count from sql directly
            Try
                Dim sCntSql As String = ClientCompany.SelectCountSQL
                TotalRecs = Conn.ExecuteScalar(sCntSql)
            Catch
                TotalRecs = -1
            End Try
            Dim dr As SqlDataReader = Conn.GetDataReader(sSql)
            ' If the count query failed, the rows are counted by reading the list query through;
            ' the forward-only reader is then closed and the query run again for the caller.
            If TotalRecs < 0 AndAlso dr IsNot Nothing AndAlso dr.HasRows Then
                TotalRecs = 0
                While dr.Read
                    TotalRecs += 1
                End While
                dr.Close()
                dr = Conn.GetDataReader(sSql)
            End If

            ' Call Recordset Selected event
            ClientCompany.Recordset_Selected(dr)
            Return dr
        End Function

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim dr As SqlDataReader = Nothing
            Dim sFilter As String = ClientCompany.KeyFilter

            ' Call Row Selecting event
            ClientCompany.Row_Selecting(sFilter)

            ' Load sql based on filter
            ClientCompany.CurrentFilter = sFilter
            Dim sSql As String = ClientCompany.SQL
            ' Any exception counts as no row; Finally closes the temporary reader on every path.
            Try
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
            If dr Is Nothing Then
                Exit Sub
            End If

            ' Get the field contents
            Dim row As OrderedDictionary = Conn.GetRow(dr)

            ' Call Row Selected event
            ClientCompany.Row_Selected(row)
            ClientCompany.ClientID.DbValue = row("ClientID")
            ClientCompany.CompanyID.DbValue = row("CompanyID")
            ClientCompany.Date_Add.DbValue = row("Date_Add")
        End Sub

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Initialize URLs
            ViewUrl = ClientCompany.ViewUrl
            EditUrl = ClientCompany.EditUrl
            DeleteUrl = ClientCompany.DeleteUrl

            ' Call Row_Rendering event
            ClientCompany.Row_Rendering()

            ' View row
            If (ClientCompany.RowType = EW_ROWTYPE_VIEW) Then ' View row

                ' ClientID
                ClientCompany.ClientID.ViewValue = ClientCompany.ClientID.CurrentValue
                ClientCompany.ClientID.ViewCustomAttributes = ""

                ' CompanyID
                If (ew_NotEmpty(ClientCompany.CompanyID.CurrentValue)) Then
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(ClientCompany.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' With no matching company the raw CompanyID is shown; an empty ID is DBNull.
                    If (drWrk.Read()) Then
                        ClientCompany.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        ClientCompany.CompanyID.ViewValue = ClientCompany.CompanyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ClientCompany.CompanyID.ViewValue = System.DBNull.Value
                End If
                ClientCompany.CompanyID.ViewCustomAttributes = ""

                ' Date_Add
                ClientCompany.Date_Add.ViewValue = ClientCompany.Date_Add.CurrentValue
                ClientCompany.Date_Add.ViewValue = ew_FormatDateTime(ClientCompany.Date_Add.ViewValue, 11)
                ClientCompany.Date_Add.ViewCustomAttributes = ""

                ' ClientID
                ClientCompany.ClientID.LinkCustomAttributes = ""
                ClientCompany.ClientID.HrefValue = ""
                ClientCompany.ClientID.TooltipValue = ""

                ' CompanyID
                ClientCompany.CompanyID.LinkCustomAttributes = ""
                ClientCompany.CompanyID.HrefValue = ""
                ClientCompany.CompanyID.TooltipValue = ""

                ' Date_Add
                ClientCompany.Date_Add.LinkCustomAttributes = ""
                ClientCompany.Date_Add.HrefValue = ""
                ClientCompany.Date_Add.TooltipValue = ""
            End If

            ' Call Row Rendered event (not for aggregate init rows)
            If (ClientCompany.RowType <> EW_ROWTYPE_AGGREGATEINIT) Then
                ClientCompany.Row_Rendered()
            End If
        End Sub

        '
        ' Set up export options
        '
        Public Sub SetupExportOptions()
            Dim oListOpt As cListOption

            ' Printer friendly
            oListOpt = ExportOptions.Add("print")
            oListOpt.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            oListOpt.Visible = True

            ' Hide options for export
            If (ew_NotEmpty(ClientCompany.Export) OrElse ew_NotEmpty(ClientCompany.CurrentAction)) Then
                ExportOptions.HideAllOptions()
            End If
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

        ' ListOptions Load event
        Public Sub ListOptions_Load()
        End Sub

        ' ListOptions Rendered event
        Public Sub ListOptions_Rendered()
        End Sub

#Region "Page Class Members"
        Private drWrk As DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DisplayRecs As Integer
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public SearchWhere As String
        Public RecCnt As Integer
        Public Recordset As SqlDataReader
        Public RowCnt As Integer
        Public RowIndex As Object
        Public KeyCount As Integer = 0
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public ListOptions As cListOptions
        Public ExportOptions As cListOptions
        Public Pager As Object
#End Region

#Region "Message display"
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter adds to the message already in session, so several messages set
                ' during one request are shown together.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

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

        Public Sub ShowMessage()
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            ' Each message is cleared from session once written, so it is shown once.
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
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub
#End Region

#Region "Page Functions"
        Public ReadOnly Property PageUrl() As String
            Get
                ' Always ends in "?" or "&", so callers append "name=value" directly.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ClientCompany.UseTokenInUrl Then sUrl = sUrl & "t=" & ClientCompany.TableVar & "&"
                Return sUrl
            End Get
        End Property

        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header
        End Sub

        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer
        End Sub

        Public Function IsPageRequest() As Boolean
            ' With a token in the URL, a "t" in the query string overrides the posted "t"; without
            ' a token every request counts.
            If ClientCompany.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If ObjForm IsNot Nothing Then
                    bPageRequest = ClientCompany.TableVar = ObjForm.GetValue("t")
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = ClientCompany.TableVar = ew_Get("t")
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function
#End Region

#Region "Class Variables"
        Public ReadOnly Property AspNetPage() As ClientCompanylist
            Get
                Return CType(m_ParentPage, ClientCompanylist)
            End Get
        End Property

        ''' <summary>
        ''' Table objects live on the parent page and are shared with it.
        ''' </summary>
        Public Property ClientCompany As cClientCompany
            Get
                Return ParentPage.ClientCompany
            End Get
            Set
                ParentPage.ClientCompany = Value
            End Set
        End Property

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
