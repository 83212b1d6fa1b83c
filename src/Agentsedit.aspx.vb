' Serves the page that edits one row of the Agents table. The outer page builds a cAgents_edit
' object on load, which checks login and edit permission, reads the AgentID key from the query
' string, and then either loads the stored row for display or, when the form posts an a_edit
' action, validates the posted values and writes them back. Field values move from the form
' (LoadFormValues) or from the database (LoadRowValues) into the Agents table object, and
' RenderRow turns them into edit values, option lists and links for the markup. Status text is
' kept in session keys between requests, and ShowMessage writes it once and then clears it.
' Page_Terminate runs the unload hooks, disposes the connection and table objects and redirects
' when given a URL; Dispose calls it with no URL when the outer page unloads.
Imports AspNetMaker9_Travel_System_Centralized
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Agentsedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Holds the edit page object for this request. Page_Load sets it and Page_Unload checks it, so
    ''' it stays Nothing if Page_Load never ran.
    ''' </summary>
    Public Agents_edit As cAgents_edit

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Create page object
        Agents_edit = New cAgents_edit(Me)
        ' The order matters. CurrentPage is assigned before Page_Init, so code that reads
        ' CurrentPage during initialization already finds this object. Page_Init does the security
        ' checks and may redirect before any processing starts. Page_Main runs last, once the form
        ' object exists.
        CurrentPage = Agents_edit

        ' Initialize page object
        Agents_edit.Page_Init()

        ' Page Load event
        Response.Buffer = True
        ew_Header(False)

        ' Page main processing
        Agents_edit.Page_Main()

    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page Unload event
        If Not Agents_edit Is Nothing Then
            ' Dispose ends in Page_Terminate with an empty URL, so resources are released without
            ' a redirect. The Nothing check covers an unload where Page_Load never created the
            ' object.
            Agents_edit.Dispose()
        End If

    End Sub

#Region "Page class"

    ''' <summary>
    ''' Holds the page logic for editing one Agents row. It reaches the table, user table, language
    ''' and connection objects through inherited members and properties, and the constructor creates
    ''' each of them only when it doesn't exist yet.
    ''' </summary>
    Public Class cAgents_edit
        Inherits AspNetMakerPage
        Implements IDisposable

#Region "Page Inline Script"

        ' Page Inline Script
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String

#End Region

#Region "Page Functions"

#Region "Page Breaking functions"

        ' Message
        Public Property Message() As String
            Get
                ' Reads the pending general message straight from session. The failure and success
                ' properties follow the same pattern, each with its own session key.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter doesn't simply replace the stored text. It hands the current session
                ' text and the new value to ew_AddMessage and writes the resulting msg back, so
                ' several sets within one request pass through ew_AddMessage's combining rule
                ' before anything is displayed.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure Message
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

        ' Success Message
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

        ' Show Message
        Sub ShowMessage()
            ' Each of the three message kinds is read from session and offered to Message_Showing,
            ' which can alter it by reference. It is then written in a paragraph with its own CSS
            ' class and cleared in session. A message set before a redirect is therefore shown
            ' once on the next page and not again.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

#End Region

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' Builds this page's URL ending in ? or &, ready for more query parameters. For
                ' example, if ew_CurrentPage returned Agentsedit.aspx, the token were on and
                ' TableVar were Agents, the result would be Agentsedit.aspx?t=Agents&.
                Dim sPageUrl As String = ew_CurrentPage() & "?"
                If Agents.UseTokenInUrl Then sPageUrl = sPageUrl & "t=" & Agents.TableVar & "&"
                Return sPageUrl
            End Get
        End Property

        ' Show Page Header
        Sub ShowPageHeader()
            ' Header and footer text pass by reference through Page_DataRendering and
            ' Page_DataRendered before output, so those hooks can set or change the text. An empty
            ' result writes nothing.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>") ' Header exists, display
        End Sub

        ' Show Page Footer
        Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>") ' Footer exists, display
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' When the table uses a URL token, the request counts as this page's only if a t value
            ' matches TableVar. The posted form's t is checked first, and a non-empty query-string
            ' t then overrides it. For example, with TableVar Agents, form t=Agents plus query
            ' t=Users gives False, and no t anywhere also gives False. Without the token every
            ' request is accepted.
            If Agents.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If (Not ObjForm Is Nothing) Then
                    bPageRequest = (Agents.TableVar = ObjForm.GetValue("t"))
                End If
                If (ew_Get("t") <> "") Then
                    bPageRequest = (Agents.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

#End Region

#Region "Page class constructor"

        ' Parent page
        Public ReadOnly Property AspNetPage() As Agentsedit
            Get
                ' Gives typed access to the outer page that was passed to the constructor.
                Return CType(m_ParentPage, Agentsedit)
            End Get
        End Property

        ' Agents
        Public Property Agents() As cAgents
            Get
                ' Agents and Users are read and written through ParentPage, so the table objects
                ' are held there rather than on this object. The constructor's Nothing checks keep
                ' it from replacing ones already set.
                Return ParentPage.Agents
            End Get
            Set(ByVal v As cAgents)
                ParentPage.Agents = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' AspNetMakerPage class constructor
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Records the parent page and the identity strings, then creates the language, Agents,
            ' Users and connection objects only when they are missing. Agents has to exist before
            ' m_Table and CurrentTable are pointed at it, which is why the table is set up before
            ' those assignments.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "Agents_edit"
            m_PageObjTypeName = "cAgents_edit"

            ' Initialize language object
            If Language Is Nothing Then
                Language = New cLanguage(Me)
            End If

            ' Initialize table object
            If Agents Is Nothing Then
                Agents = New cAgents(Me)
            End If

            ' Initialize user table object
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name (for backward compatibility only)
            m_TableName = "Agents"

            ' Table object (for backward compatibility only)
            m_Table = Agents
            CurrentTable = Agents

            ' Open connection
            If Conn Is Nothing Then
                ' A connection created here is disposed in Page_Terminate.
                Conn = New cConnection
            End If
        End Sub

        ' Initialize page object
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Login is checked before anything else. If auto-login fails, the current URL is saved
            ' and the user is sent to login.aspx. Response.Redirect with one argument ends the
            ' response, so on that path the later checks, the form object and Page_Load never run.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If
            ' Permission loading is wrapped by the Loading and Loaded hooks. LoadCurrentUserLevel
            ' needs TableName, which the constructor set to Agents.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' Login is checked a second time because the permission hooks and level loading run in
            ' between.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Call Page_Terminate("login.aspx")
            End If
            ' A user who is logged in but lacks edit rights is sent back to the list page rather
            ' than to the login page.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Call Page_Terminate("Agentslist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user. After this, the form object is
            ' created and the global and page load hooks run, so ObjForm exists before Page_Main
            ' reads it.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' Global page loading event
            ParentPage.Page_Loading()

            ' Call page load
            Page_Load()

        End Sub

#End Region

#Region "Page class destructor"

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose

            ' Page Terminate
            Page_Terminate("")
        End Sub

        ' Page_Terminate
        Sub Page_Terminate(ByVal url As String)

            ' Page unload event
            Page_Unload()

            ' Global page unloaded event
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Dim sRedirectUrl As String = url
            ' Page_Redirecting gets the target by reference and may change or clear it. Only its
            ' final value decides whether a redirect happens.
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()

            ' Dispose records
            Agents.Dispose()
            ' The connection and both table objects are disposed on every pass through here,
            ' whether or not a redirect follows. Nothing may use them after Page_Terminate
            ' returns.
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Buffered output is discarded before redirecting, which works because Page_Load
                ' turned on Response.Buffer. An empty URL, as passed by Dispose, skips both steps.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

#End Region

#Region "Main Processing"

        ''' <summary>
        ''' Scratch members shared by the lookups and option lists in RenderRow. Each lookup
        ''' overwrites them, so their values only mean something right after they are set.
        ''' </summary>
        Private RsWrk As ArrayList
        Private drWrk As DbDataReader
        Private sSqlWrk As String ' Sql for searching
        Private sWhereWrk As String ' Search where clause
        Private sFilterWrk As String ' Filter clause
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary ' Data record
        Private armultiwrk() As String

        '
        ' Page main processing
        '
        Sub Page_Main()
            ' The key is taken from the query string when present. A post is recognized by a
            ' non-empty a_edit form value, which becomes the current action before the posted
            ' fields are loaded and checked.
            If (Not ew_Get("AgentID") = "") Then
                Agents.AgentID.QueryStringValue = ew_Get("AgentID")
            End If

            ' Process form if post back
            If ObjForm.GetValue("a_edit") <> "" Then ' Check if form for update
                Agents.CurrentAction = ObjForm.GetValue("a_edit") ' Get form action
                LoadFormValues() ' Get form values
                ' On validation failure the action is cleared, so the Select below matches neither
                ' case, and the collected gsFormError becomes the failure message.
                ' RestoreFormValues then reloads the row and puts the posted values back for
                ' redisplay.
                If Not ValidateForm() Then ' Form error, reset action
                    Agents.CurrentAction = ""
                    FailureMessage = gsFormError
                    Agents.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                End If
            Else
                ' Without a post, the action "I" makes the page load and show the stored row.
                Agents.CurrentAction = "I" ' Default action is display
            End If
            ' With no key there is nothing to edit, so the user goes to the list page. The
            ' redirect ends the response, and the Select isn't reached.
            If ew_Empty(Agents.AgentID.CurrentValue) Then
                Page_Terminate("Agentslist.aspx") ' Nothing to edit, return
            End If

            ' Perform action based on CurrentAction
            Dim url As String
            ' "I" loads and shows the stored row, "U" writes the posted values, and a cleared
            ' action falls through both cases straight to rendering.
            Select Case Agents.CurrentAction
                Case "I" ' Get a record to display
                    ' A key that matches no row also returns to the list, carrying the NoRecord
                    ' phrase in session for ShowMessage on that page.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("Agentslist.aspx") ' No matching record, return to list
                    End If
                Case "U" ' Update
                    ' SendEmail is set before EditRow so the update path can see it.
                    Agents.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        ' On success, the success phrase goes into session and the user is
                        ' redirected to the table's ReturnUrl. On failure, EditRow has already set
                        ' any failure message, and the form is redisplayed with the posted values.
                        url = Agents.ReturnUrl ' Get return url
                        Page_Terminate(url) ' Return to caller
                    Else
                        Agents.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            Agents.RowType = EW_ROWTYPE_EDIT ' Render as Edit
            ' Whatever the action, the row is rendered in edit mode after per-field attributes are
            ' reset. The form then shows either the stored row or the restored posted values.
            Agents.ResetAttrs()
            RenderRow()
        End Sub

#Region "Get Upload Files"

        ' Get upload files
        Sub GetUploadFiles()
            ' Reads a_confirm from the first form row and then restores the previous index, so the
            ' form object's position is the same after the call as before it.
            Dim bPostBack As Boolean

            ' Get upload data
            Dim index As Integer = ObjForm.Index
            ObjForm.Index = 0
            bPostBack = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index
        End Sub

#End Region

#Region "Load form values"

        ' Load form values
        Sub LoadFormValues()

            ' Load from form collection
            If Not Agents.AgentID.FldIsDetailKey Then
                ' Copies each posted x_ field into FormValue. Fields flagged as detail keys are
                ' skipped, so their values aren't taken from the post.
                Agents.AgentID.FormValue = ObjForm.GetValue("x_AgentID")
            End If
            If Not Agents.AgentName_Unused.FldIsDetailKey Then
                Agents.AgentName_Unused.FormValue = ObjForm.GetValue("x_AgentName_Unused")
            End If
            If Not Agents.CountryID.FldIsDetailKey Then
                Agents.CountryID.FormValue = ObjForm.GetValue("x_CountryID")
            End If
            If Not Agents.Phone.FldIsDetailKey Then
                Agents.Phone.FormValue = ObjForm.GetValue("x_Phone")
            End If
            If Not Agents.Fax.FldIsDetailKey Then
                Agents.Fax.FormValue = ObjForm.GetValue("x_Fax")
            End If
            If Not Agents.zEmail.FldIsDetailKey Then
                Agents.zEmail.FormValue = ObjForm.GetValue("x_zEmail")
            End If
            If Not Agents.WebSite.FldIsDetailKey Then
                Agents.WebSite.FormValue = ObjForm.GetValue("x_WebSite")
            End If
            If Not Agents.HotLine.FldIsDetailKey Then
                Agents.HotLine.FormValue = ObjForm.GetValue("x_HotLine")
            End If
            If Not Agents.SenderEmail.FldIsDetailKey Then
                Agents.SenderEmail.FormValue = ObjForm.GetValue("x_SenderEmail")
            End If
            If Not Agents.SenderName.FldIsDetailKey Then
                Agents.SenderName.FormValue = ObjForm.GetValue("x_SenderName")
            End If
            If Not Agents.BCC.FldIsDetailKey Then
                Agents.BCC.FormValue = ObjForm.GetValue("x_BCC")
            End If
            If Not Agents.GoogleMap.FldIsDetailKey Then
                Agents.GoogleMap.FormValue = ObjForm.GetValue("x_GoogleMap")
            End If
            If Not Agents.Show.FldIsDetailKey Then
                Agents.Show.FormValue = ObjForm.GetValue("x_Show")
            End If
            If Not Agents.UserID_Add.FldIsDetailKey Then
                Agents.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Agents.Date_Add.FldIsDetailKey Then
                Agents.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                If (ObjForm.HasValue("x_Date_Add")) Then
                    ' Date fields are converted only when the post actually contains them. The
                    ' conversion uses format code 11, the same code RenderRow passes to
                    ' ew_FormatDateTime, so a displayed date parses back into a stored value.
                    Agents.Date_Add.CurrentValue = ew_UnformatDateTime(Agents.Date_Add.CurrentValue, 11)
                End If
            End If
            If Not Agents.UserID_Edit.FldIsDetailKey Then
                Agents.UserID_Edit.FormValue = ObjForm.GetValue("x_UserID_Edit")
            End If
            If Not Agents.Date_Edit.FldIsDetailKey Then
                Agents.Date_Edit.FormValue = ObjForm.GetValue("x_Date_Edit")
                If (ObjForm.HasValue("x_Date_Edit")) Then
                    Agents.Date_Edit.CurrentValue = ew_UnformatDateTime(Agents.Date_Edit.CurrentValue, 11)
                End If
            End If
        End Sub

#End Region

        ' Restore form values
        Sub RestoreFormValues()
            ' Calling LoadRow first re-reads the stored row and runs Row_Selected. Every listed
            ' field is then overwritten with its posted FormValue, so the redisplayed form shows
            ' what the user entered even if LoadRow found nothing.
            LoadRow()
            Agents.AgentID.CurrentValue = Agents.AgentID.FormValue
            Agents.AgentName_Unused.CurrentValue = Agents.AgentName_Unused.FormValue
            Agents.CountryID.CurrentValue = Agents.CountryID.FormValue
            Agents.Phone.CurrentValue = Agents.Phone.FormValue
            Agents.Fax.CurrentValue = Agents.Fax.FormValue
            Agents.zEmail.CurrentValue = Agents.zEmail.FormValue
            Agents.WebSite.CurrentValue = Agents.WebSite.FormValue
            Agents.HotLine.CurrentValue = Agents.HotLine.FormValue
            Agents.SenderEmail.CurrentValue = Agents.SenderEmail.FormValue
            Agents.SenderName.CurrentValue = Agents.SenderName.FormValue
            Agents.BCC.CurrentValue = Agents.BCC.FormValue
            Agents.GoogleMap.CurrentValue = Agents.GoogleMap.FormValue
            Agents.Show.CurrentValue = Agents.Show.FormValue
            Agents.UserID_Add.CurrentValue = Agents.UserID_Add.FormValue
            Agents.Date_Add.CurrentValue = Agents.Date_Add.FormValue
            ' Dates get the same format-11 conversion as in LoadFormValues.
            Agents.Date_Add.CurrentValue = ew_UnformatDateTime(Agents.Date_Add.CurrentValue, 11)
            Agents.UserID_Edit.CurrentValue = Agents.UserID_Edit.FormValue
            Agents.Date_Edit.CurrentValue = Agents.Date_Edit.FormValue
            Agents.Date_Edit.CurrentValue = ew_UnformatDateTime(Agents.Date_Edit.CurrentValue, 11)
        End Sub

        ' Load row based on key values
        Function LoadRow() As Boolean
            ' Finds the row for the current key. The table object builds KeyFilter, Row_Selecting
            ' can change it by reference, and the result becomes CurrentFilter so that Agents.SQL
            ' selects only that row. Returns True only when a row was read; any exception returns
            ' False instead of propagating.
            Dim dr As SqlClient.SqlDataReader = Nothing
            Dim sFilter As String = Agents.KeyFilter

            ' Call Row Selecting event
            Agents.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Agents.CurrentFilter = sFilter
            Dim sSql As String = Agents.SQL
            Try
                dr = Conn.GetTempDataReader(sSql)
                If dr.Read() Then
                    LoadRowValues(dr) ' Load row values
                    Return True
                Else
                    Return False
                End If
            Catch
                Return False
            Finally
                ' The temporary reader is released through the connection on every path, including
                ' the Returns inside Try, because Finally always runs.
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Sub LoadRowValues(ByRef dr As SqlClient.SqlDataReader)
            ' A Nothing reader leaves all field values as they were.
            If dr Is Nothing Then
                Exit Sub
            End If

            ' Call row selected event
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected receives the row dictionary before the fields are filled from it. Any
            ' entries it changes are the values that end up in the fields.
            Agents.Row_Selected(row)
            Agents.AgentID.DbValue = row("AgentID")
            Agents.AgentName_Unused.DbValue = row("AgentName_Unused")
            Agents.CountryID.DbValue = row("CountryID")
            Agents.Phone.DbValue = row("Phone")
            Agents.Fax.DbValue = row("Fax")
            ' The field named zEmail is filled from the Email column.
            Agents.zEmail.DbValue = row("Email")
            Agents.WebSite.DbValue = row("WebSite")
            Agents.HotLine.DbValue = row("HotLine")
            Agents.SenderEmail.DbValue = row("SenderEmail")
            Agents.SenderName.DbValue = row("SenderName")
            Agents.BCC.DbValue = row("BCC")
            Agents.GoogleMap.DbValue = row("GoogleMap")
            ' Show is normalized to the strings 1 or 0 whatever type the column returns, because
            ' the view branch and the Show option list compare against those strings. For example,
            ' a value that ew_ConvertToBool treats as true becomes 1.
            Agents.Show.DbValue = IIf(ew_ConvertToBool(row("Show")), "1", "0")
            Agents.UserID_Add.DbValue = row("UserID_Add")
            Agents.Date_Add.DbValue = row("Date_Add")
            Agents.UserID_Edit.DbValue = row("UserID_Edit")
            Agents.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Sub RenderRow()

            ' Call Row_Rendering event
            Agents.Row_Rendering()

            '
            ' Render row
            '

            If (Agents.RowType = EW_ROWTYPE_VIEW) Then ' View row

                ' AgentID
                Agents.AgentID.ViewValue = Agents.AgentID.CurrentValue
                ' RenderRow fills each field's display data for the current RowType. The view
                ' branch sets ViewValue, using lookups for IDs and links for the web fields. The
                ' edit branch sets EditValue, using encoded text and option lists.
                Agents.AgentID.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.ViewValue = Agents.AgentName_Unused.CurrentValue
                Agents.AgentName_Unused.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Agents.CountryID.CurrentValue) Then
                    ' For display, the country name replaces the stored ID. With CountryID 5, and
                    ' if ew_AdjustSql returns it unchanged, the query becomes SELECT [Name_Unused]
                    ' FROM [dbo].[Country] WHERE ([IsActiveWebsite] = 1) AND ([CountryID] = 5)
                    ' ORDER BY [Name_Unused] Asc.
                    sFilterWrk = "[CountryID] = " & ew_AdjustSql(Agents.CountryID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Country]"
                    sWhereWrk = ""

                    ' Set up lookup SQL and connection
                    sLookupTblFilter = "[IsActiveWebsite] = 1"
                    ' Each filter part is wrapped in parentheses and joined with AND only when the
                    ' clause already has text, so no stray AND appears whichever parts are empty.
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk = sWhereWrk & " AND "
                        End If
                        sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                    End If
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk = sWhereWrk & " AND "
                        End If
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        Agents.CountryID.ViewValue = drWrk("Name_Unused") ' Get value
                    Else
                        ' If no active country matches, the raw ID is shown instead of a name. A
                        ' country not flagged IsActiveWebsite therefore displays as its number.
                        Agents.CountryID.ViewValue = Agents.CountryID.CurrentValue ' Get value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty ID displays as DBNull, and no lookup is run.
                    Agents.CountryID.ViewValue = System.DBNull.Value
                End If
                Agents.CountryID.ViewCustomAttributes = ""

                ' Phone
                Agents.Phone.ViewValue = Agents.Phone.CurrentValue
                Agents.Phone.ViewCustomAttributes = ""

                ' Fax
                Agents.Fax.ViewValue = Agents.Fax.CurrentValue
                Agents.Fax.ViewCustomAttributes = ""

                ' zEmail
                Agents.zEmail.ViewValue = Agents.zEmail.CurrentValue
                Agents.zEmail.ViewCustomAttributes = ""

                ' WebSite
                Agents.WebSite.ViewValue = Agents.WebSite.CurrentValue
                Agents.WebSite.ViewCustomAttributes = ""

                ' HotLine
                Agents.HotLine.ViewValue = Agents.HotLine.CurrentValue
                Agents.HotLine.ViewCustomAttributes = ""

                ' SenderEmail
                Agents.SenderEmail.ViewValue = Agents.SenderEmail.CurrentValue
                Agents.SenderEmail.ViewCustomAttributes = ""

                ' SenderName
                Agents.SenderName.ViewValue = Agents.SenderName.CurrentValue
                Agents.SenderName.ViewCustomAttributes = ""

                ' BCC
                Agents.BCC.ViewValue = Agents.BCC.CurrentValue
                Agents.BCC.ViewCustomAttributes = ""

                ' GoogleMap
                Agents.GoogleMap.ViewValue = Agents.GoogleMap.CurrentValue
                Agents.GoogleMap.ViewCustomAttributes = ""

                ' Show
                If (Convert.ToString(Agents.Show.CurrentValue) = "1") Then
                    ' Only the string 1 counts as yes; anything else, DBNull included, takes the
                    ' second caption. A blank tag caption falls back to Y or N.
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(1) <> "", Agents.Show.FldTagCaption(1), "Y")
                Else
                    Agents.Show.ViewValue = IIf(Agents.Show.FldTagCaption(2) <> "", Agents.Show.FldTagCaption(2), "N")
                End If
                Agents.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Agents.UserID_Add.CurrentValue) Then
                    ' The creator and last-editor IDs are shown as the user's FullName, using the
                    ' same lookup pattern but with no table filter or ordering. An unmatched ID
                    ' shows as the ID itself.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk = sWhereWrk & " AND "
                        End If
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        Agents.UserID_Add.ViewValue = drWrk("FullName") ' Get value
                    Else
                        Agents.UserID_Add.ViewValue = Agents.UserID_Add.CurrentValue ' Get value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Add.ViewValue = System.DBNull.Value
                End If
                Agents.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Agents.Date_Add.ViewValue = Agents.Date_Add.CurrentValue
                ' Dates are formatted with code 11, the same code LoadFormValues and
                ' RestoreFormValues use to parse them back.
                Agents.Date_Add.ViewValue = ew_FormatDateTime(Agents.Date_Add.ViewValue, 11)
                Agents.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Agents.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Agents.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If (sFilterWrk <> "") Then
                        If (sWhereWrk <> "") Then
                            sWhereWrk = sWhereWrk & " AND "
                        End If
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If (sWhereWrk <> "") Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If (drWrk.Read()) Then
                        Agents.UserID_Edit.ViewValue = drWrk("FullName") ' Get value
                    Else
                        Agents.UserID_Edit.ViewValue = Agents.UserID_Edit.CurrentValue ' Get value
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Agents.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                Agents.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Agents.Date_Edit.ViewValue = Agents.Date_Edit.CurrentValue
                Agents.Date_Edit.ViewValue = ew_FormatDateTime(Agents.Date_Edit.ViewValue, 11)
                Agents.Date_Edit.ViewCustomAttributes = ""

                '
                ' Render link
                '

                ' AgentID
                Agents.AgentID.LinkCustomAttributes = ""
                ' Link settings are cleared for most fields. Only zEmail and WebSite get an href.
                Agents.AgentID.HrefValue = ""
                Agents.AgentID.TooltipValue = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.LinkCustomAttributes = ""
                Agents.AgentName_Unused.HrefValue = ""
                Agents.AgentName_Unused.TooltipValue = ""

                ' CountryID
                Agents.CountryID.LinkCustomAttributes = ""
                Agents.CountryID.HrefValue = ""
                Agents.CountryID.TooltipValue = ""

                ' Phone
                Agents.Phone.LinkCustomAttributes = ""
                Agents.Phone.HrefValue = ""
                Agents.Phone.TooltipValue = ""

                ' Fax
                Agents.Fax.LinkCustomAttributes = ""
                Agents.Fax.HrefValue = ""
                Agents.Fax.TooltipValue = ""

                ' zEmail
                Agents.zEmail.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.zEmail.CurrentValue) Then
                    ' The href is the view value if one exists, otherwise the raw value, and the
                    ' link opens in a new window. In export mode, ew_ConvertFullUrl is applied to
                    ' it. A DBNull value produces no link.
                    Agents.zEmail.HrefValue = IIf(ew_NotEmpty(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.ViewValue), Convert.ToString(Agents.zEmail.CurrentValue))
                    Agents.zEmail.LinkAttrs("target") = "_blank"
                    If (Agents.Export <> "") Then
                        Agents.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.zEmail.HrefValue))
                    End If
                Else
                    Agents.zEmail.HrefValue = ""
                End If
                Agents.zEmail.TooltipValue = ""

                ' WebSite
                Agents.WebSite.LinkCustomAttributes = ""
                If Not IsDBNull(Agents.WebSite.CurrentValue) Then
                    Agents.WebSite.HrefValue = IIf(ew_NotEmpty(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.ViewValue), Convert.ToString(Agents.WebSite.CurrentValue))
                    Agents.WebSite.LinkAttrs("target") = "_blank"
                    If (Agents.Export <> "") Then
                        Agents.WebSite.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.WebSite.HrefValue))
                    End If
                Else
                    Agents.WebSite.HrefValue = ""
                End If
                Agents.WebSite.TooltipValue = ""

                ' HotLine
                Agents.HotLine.LinkCustomAttributes = ""
                Agents.HotLine.HrefValue = ""
                Agents.HotLine.TooltipValue = ""

                ' SenderEmail
                Agents.SenderEmail.LinkCustomAttributes = ""
                Agents.SenderEmail.HrefValue = ""
                Agents.SenderEmail.TooltipValue = ""

                ' SenderName
                Agents.SenderName.LinkCustomAttributes = ""
                Agents.SenderName.HrefValue = ""
                Agents.SenderName.TooltipValue = ""

                ' BCC
                Agents.BCC.LinkCustomAttributes = ""
                Agents.BCC.HrefValue = ""
                Agents.BCC.TooltipValue = ""

                ' GoogleMap
                Agents.GoogleMap.LinkCustomAttributes = ""
                Agents.GoogleMap.HrefValue = ""
                Agents.GoogleMap.TooltipValue = ""

                ' Show
                Agents.Show.LinkCustomAttributes = ""
                Agents.Show.HrefValue = ""
                Agents.Show.TooltipValue = ""

                ' UserID_Add
                Agents.UserID_Add.LinkCustomAttributes = ""
                Agents.UserID_Add.HrefValue = ""
                Agents.UserID_Add.TooltipValue = ""

                ' Date_Add
                Agents.Date_Add.LinkCustomAttributes = ""
                Agents.Date_Add.HrefValue = ""
                Agents.Date_Add.TooltipValue = ""

                ' UserID_Edit
                Agents.UserID_Edit.LinkCustomAttributes = ""
                Agents.UserID_Edit.HrefValue = ""
                Agents.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                Agents.Date_Edit.LinkCustomAttributes = ""
                Agents.Date_Edit.HrefValue = ""
                Agents.Date_Edit.TooltipValue = ""
            ElseIf (Agents.RowType = EW_ROWTYPE_EDIT) Then ' Edit row

                ' AgentID
                Agents.AgentID.EditCustomAttributes = ""
                ' Unlike the text fields below, which go through ew_HtmlEncode, the key is put
                ' into EditValue as it stands.
                Agents.AgentID.EditValue = Agents.AgentID.CurrentValue
                Agents.AgentID.ViewCustomAttributes = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.EditCustomAttributes = ""
                Agents.AgentName_Unused.EditValue = ew_HtmlEncode(Agents.AgentName_Unused.CurrentValue)

                ' CountryID
                Agents.CountryID.EditCustomAttributes = ""

                ' Edit
                sFilterWrk = ""
                ' The country option list uses only the active-site filter, because sFilterWrk is
                ' empty here. It therefore lists every country with IsActiveWebsite = 1, sorted by
                ' name.
                sSqlWrk = "SELECT [CountryID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Country]"
                sWhereWrk = ""

                ' Set up lookup SQL and connection
                sLookupTblFilter = "[IsActiveWebsite] = 1"
                If ew_NotEmpty(sLookupTblFilter) Then
                    If (sWhereWrk <> "") Then
                        sWhereWrk = sWhereWrk & " AND "
                    End If
                    sWhereWrk = sWhereWrk & "(" & sLookupTblFilter & ")"
                End If
                If (sFilterWrk <> "") Then
                    If (sWhereWrk <> "") Then
                        sWhereWrk = sWhereWrk & " AND "
                    End If
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If (sWhereWrk <> "") Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                ' A placeholder entry is inserted at position 0, with key 0 holding an empty value
                ' and key 1 holding the PleaseSelect phrase, so the list starts with a blank
                ' choice. Since CountryID is required, ValidateForm rejects that blank if it is
                ' posted.
                alwrk.Insert(0, New Specialized.OrderedDictionary())
                CType(alwrk(0), Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                ' For CountryID, EditValue holds the whole option list rather than a single value.
                Agents.CountryID.EditValue = alwrk

                ' Phone
                Agents.Phone.EditCustomAttributes = ""
                Agents.Phone.EditValue = ew_HtmlEncode(Agents.Phone.CurrentValue)

                ' Fax
                Agents.Fax.EditCustomAttributes = ""
                Agents.Fax.EditValue = ew_HtmlEncode(Agents.Fax.CurrentValue)

                ' zEmail
                Agents.zEmail.EditCustomAttributes = ""
                Agents.zEmail.EditValue = ew_HtmlEncode(Agents.zEmail.CurrentValue)

                ' WebSite
                Agents.WebSite.EditCustomAttributes = ""
                Agents.WebSite.EditValue = ew_HtmlEncode(Agents.WebSite.CurrentValue)

                ' HotLine
                Agents.HotLine.EditCustomAttributes = ""
                Agents.HotLine.EditValue = ew_HtmlEncode(Agents.HotLine.CurrentValue)

                ' SenderEmail
                Agents.SenderEmail.EditCustomAttributes = ""
                Agents.SenderEmail.EditValue = ew_HtmlEncode(Agents.SenderEmail.CurrentValue)

                ' SenderName
                Agents.SenderName.EditCustomAttributes = ""
                Agents.SenderName.EditValue = ew_HtmlEncode(Agents.SenderName.CurrentValue)

                ' BCC
                Agents.BCC.EditCustomAttributes = ""
                Agents.BCC.EditValue = ew_HtmlEncode(Agents.BCC.CurrentValue)

                ' GoogleMap
                Agents.GoogleMap.EditCustomAttributes = ""
                Agents.GoogleMap.EditValue = ew_HtmlEncode(Agents.GoogleMap.CurrentValue)

                ' Show
                Agents.Show.EditCustomAttributes = ""

                ' Edit
                alwrk = New ArrayList
                ' Show offers exactly two entries, each with its value under key 0 and its caption
                ' under key 1. The first is 1 with the first tag caption or Yes, the second is 0
                ' with the second tag caption or No, matching the strings LoadRowValues stores.
                odwrk = New Specialized.OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Agents.Show.FldTagCaption(1)), Agents.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New Specialized.OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Agents.Show.FldTagCaption(2)), Agents.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Agents.Show.EditValue = alwrk

                ' Edit refer script
                ' AgentID

                Agents.AgentID.HrefValue = ""

                ' AgentName_Unused
                Agents.AgentName_Unused.HrefValue = ""

                ' CountryID
                Agents.CountryID.HrefValue = ""

                ' Phone
                Agents.Phone.HrefValue = ""

                ' Fax
                Agents.Fax.HrefValue = ""

                ' zEmail
                If Not IsDBNull(Agents.zEmail.CurrentValue) Then
                    ' In the edit branch the link is built from EditValue, the HTML-encoded text,
                    ' instead of ViewValue. It gets the same new-window and export handling as in
                    ' the view branch.
                    Agents.zEmail.HrefValue = IIf(ew_NotEmpty(Agents.zEmail.EditValue), Convert.ToString(Agents.zEmail.EditValue), Convert.ToString(Agents.zEmail.CurrentValue))
                    Agents.zEmail.LinkAttrs("target") = "_blank"
                    If (Agents.Export <> "") Then Agents.zEmail.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.zEmail.HrefValue))
                Else
                    Agents.zEmail.HrefValue = ""
                End If

                ' WebSite
                If Not IsDBNull(Agents.WebSite.CurrentValue) Then
                    Agents.WebSite.HrefValue = IIf(ew_NotEmpty(Agents.WebSite.EditValue), Convert.ToString(Agents.WebSite.EditValue), Convert.ToString(Agents.WebSite.CurrentValue))
                    Agents.WebSite.LinkAttrs("target") = "_blank"
                    If (Agents.Export <> "") Then Agents.WebSite.HrefValue = ew_ConvertFullUrl(Convert.ToString(Agents.WebSite.HrefValue))
                Else
                    Agents.WebSite.HrefValue = ""
                End If

                ' HotLine
                Agents.HotLine.HrefValue = ""

                ' SenderEmail
                Agents.SenderEmail.HrefValue = ""

                ' SenderName
                Agents.SenderName.HrefValue = ""

                ' BCC
                Agents.BCC.HrefValue = ""

                ' GoogleMap
                Agents.GoogleMap.HrefValue = ""

                ' Show
                Agents.Show.HrefValue = ""

                ' UserID_Add
                Agents.UserID_Add.HrefValue = ""

                ' Date_Add
                Agents.Date_Add.HrefValue = ""

                ' UserID_Edit
                Agents.UserID_Edit.HrefValue = ""

                ' Date_Edit
                Agents.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up only for row types that show input controls.
            If (Agents.RowType = EW_ROWTYPE_ADD _
                    OrElse Agents.RowType = EW_ROWTYPE_EDIT _
                    OrElse Agents.RowType = EW_ROWTYPE_SEARCH) Then ' Add/Edit/Search row
                Agents.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If (Agents.RowType <> EW_ROWTYPE_AGGREGATEINIT) Then
                ' Row_Rendered runs for every row type except the aggregate initialization one.
                Agents.Row_Rendered()
            End If
        End Sub

#Region "Validate form"

        ' Validate form
        Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""
            ' Collects every failure into gsFormError instead of stopping at the first one.
            ' AgentID must pass ew_CheckInteger, and AgentName_Unused and CountryID must be
            ' non-empty. For example, an empty name with no country selected gives two
            ' EnterRequiredField messages, each followed by the field caption. gsFormError is
            ' reset first so errors from an earlier call don't carry over.
            If Not ew_CheckInteger(Agents.AgentID.FormValue) Then
                ew_AddMessage(gsFormError, Agents.AgentID.FldErrMsg)
            End If

            ' Check field name 'AgentName_Unused' first before field var 'x_AgentName_Unused'
            If (Not ew_Empty(Agents.AgentName_Unused.FormValue)) Then

                ' Field name 'AgentName_Unused' passed validation
            Else

                ' Field name 'AgentName_Unused' failed validation
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Agents.AgentName_Unused.FldCaption)
            End If

            ' Check field name 'CountryID' first before field var 'x_CountryID'
            If (Not ew_Empty(Agents.CountryID.FormValue)) Then

                ' Field name 'CountryID' passed validation
            Else

                ' Field name 'CountryID' failed validation
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Agents.CountryID.FldCaption)
            End If

            ' Return validate result
            Dim bValidateForm As Boolean = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because of AndAlso, Form_CustomValidate runs only when the built-in checks passed.
            ' Its error text is then passed to ew_AddMessage, and that text stays empty when the
            ' hook didn't run.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            ' When this returns False, Page_Main moves gsFormError into FailureMessage.
            Return bValidateForm
        End Function

#End Region

        ' Update record based on key values
        Function EditRow() As Boolean
            ' Reads the current row by key to keep its old values, builds rsnew from the fields'
            ' CurrentValue, lets Row_Updating veto or change it, and then updates. Returns True
            ' only when Update reports a changed row or there was nothing to send.
            Dim bEditRow As Boolean = False
            Dim dr As SqlDataReader = Nothing
            Dim row As System.Collections.Specialized.OrderedDictionary = Nothing
            Dim rsnew As New System.Collections.Specialized.OrderedDictionary
            Dim sFilter As String = Agents.KeyFilter
            Agents.CurrentFilter = sFilter
            Dim sSql As String = Agents.SQL
            Try
                ' If the reader can't be opened, the exception text becomes the failure message
                ' and the method returns False.
                dr = Conn.GetDataReader(sSql)
            Catch ex As Exception
                FailureMessage = ex.Message
                If dr IsNot Nothing Then dr.Close()
                Return False
            End Try
            ' If no row matches the key, the method returns False without setting a message of its
            ' own.
            If Not dr.Read() Then
                dr.Close()
                Return False
            End If

            ' Save old values
            Try
                ' row keeps the old values for the Row_Updating and Row_Updated events. Each
                ' SetDbValue call also gets a default value and the field's ReadOnly flag: an
                ' empty string for the name, 0 for the country, DBNull for the optional text
                ' fields and False for Show. AgentID, UserID_Add and Date_Add are not passed, so
                ' this method never writes the key or the creation data.
                row = Conn.GetRow(dr)

                ' AgentName_Unused
                Agents.AgentName_Unused.SetDbValue(rsnew, Agents.AgentName_Unused.CurrentValue, "", Agents.AgentName_Unused.ReadOnly)

                ' CountryID
                Agents.CountryID.SetDbValue(rsnew, Agents.CountryID.CurrentValue, 0, Agents.CountryID.ReadOnly)

                ' Phone
                Agents.Phone.SetDbValue(rsnew, Agents.Phone.CurrentValue, System.DBNull.Value, Agents.Phone.ReadOnly)

                ' Fax
                Agents.Fax.SetDbValue(rsnew, Agents.Fax.CurrentValue, System.DBNull.Value, Agents.Fax.ReadOnly)

                ' zEmail
                Agents.zEmail.SetDbValue(rsnew, Agents.zEmail.CurrentValue, System.DBNull.Value, Agents.zEmail.ReadOnly)

                ' WebSite
                Agents.WebSite.SetDbValue(rsnew, Agents.WebSite.CurrentValue, System.DBNull.Value, Agents.WebSite.ReadOnly)

                ' HotLine
                Agents.HotLine.SetDbValue(rsnew, Agents.HotLine.CurrentValue, System.DBNull.Value, Agents.HotLine.ReadOnly)

                ' SenderEmail
                Agents.SenderEmail.SetDbValue(rsnew, Agents.SenderEmail.CurrentValue, System.DBNull.Value, Agents.SenderEmail.ReadOnly)

                ' SenderName
                Agents.SenderName.SetDbValue(rsnew, Agents.SenderName.CurrentValue, System.DBNull.Value, Agents.SenderName.ReadOnly)

                ' BCC
                Agents.BCC.SetDbValue(rsnew, Agents.BCC.CurrentValue, System.DBNull.Value, Agents.BCC.ReadOnly)

                ' GoogleMap
                Agents.GoogleMap.SetDbValue(rsnew, Agents.GoogleMap.CurrentValue, System.DBNull.Value, Agents.GoogleMap.ReadOnly)

                ' Show
                Agents.Show.SetDbValue(rsnew, ew_ConvertToBool(Agents.Show.CurrentValue), False, Agents.Show.ReadOnly)

                ' UserID_Edit
                Agents.UserID_Edit.DbValue = CurrentUserID()
                ' The editor ID and edit time come from the server, not the form. They are written
                ' into rsnew directly, so they are set on each update attempt regardless of what
                ' was posted.
                rsnew("UserID_Edit") = Agents.UserID_Edit.DbValue

                ' Date_Edit
                Agents.Date_Edit.DbValue = ew_CurrentDateTime()
                rsnew("Date_Edit") = Agents.Date_Edit.DbValue
            Catch ex As Exception
                FailureMessage = ex.Message
                dr.Close()
                Return False
            End Try
            ' The reader is closed before the events and the update run.
            dr.Close()

            ' Call Row Updating event
            Dim bUpdateRow As Boolean = Agents.Row_Updating(row, rsnew)
            ' Row_Updating receives the old row and the new values and can block the update by
            ' returning False. If it set CancelMessage, that text becomes the failure message and
            ' is then cleared so it isn't shown again. Otherwise the UpdateCancelled phrase is
            ' used.
            If bUpdateRow Then
                Try
                    If rsnew.Count > 0 Then
                        ' Update's return value is treated as an affected-row count. Zero means no
                        ' row changed, so the edit counts as failed.
                        bEditRow = Agents.Update(rsnew) > 0
                    Else
                        ' An empty rsnew counts as success, since there was nothing to write.
                        bEditRow = True ' No field to update
                    End If
                Catch ex As Exception
                    FailureMessage = ex.Message
                    Return False
                End Try
            Else
                If (Agents.CancelMessage <> "") Then
                    FailureMessage = Agents.CancelMessage
                    Agents.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("UpdateCancelled")
                End If
                bEditRow = False
            End If

            ' Call Row Updated event
            If bEditRow Then Agents.Row_Updated(row, rsnew)
            ' Row_Updated fires only after a successful update, with the same old row and new
            ' values that Row_Updating received.
            Return bEditRow
        End Function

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
        ' type = ""|"success"|"failure"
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

#End Region

    End Class

#End Region

End Class
